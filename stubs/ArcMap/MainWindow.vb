' Stands in for ArcMap's main window: a toolbar with the add-in's buttons, a check box for each
' extension, Add Data, the data frames and the editor's versioning option; a text view of the
' focus map; a status bar.
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Desktop.AddIns

Public Class MainWindow
    Inherits Form

    Public ReadOnly Toolbar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Public ReadOnly DataFrames As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Visible = False}
    Public ReadOnly View As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False}
    Public ReadOnly Status As New ToolStripStatusLabel
    Private ReadOnly m_app As ArcMapApplication
    Private ReadOnly m_buttons As New Dictionary(Of System.Windows.Forms.Button, ESRI.ArcGIS.Desktop.AddIns.Button)
    Private WithEvents m_update As New Timer With {.Interval = 250}

    Public Sub New(ByVal app As ArcMapApplication)
        m_app = app
        Text = "ArcMap"
        Width = 900 : Height = 600
        Dim addData As New System.Windows.Forms.Button With {.Text = "Add Data...", .AutoSize = True}
        AddHandler addData.Click, AddressOf AddData_Click
        AddHandler DataFrames.SelectedIndexChanged, Sub() If DataFrames.SelectedIndex >= 0 Then m_app.SetFocusMap(m_app.MxDocument.Maps(DataFrames.SelectedIndex))
        ' ArcMap's Editor Options, Versioning tab.
        Dim versioned As New CheckBox With {.Text = "Edit a version of the database with the ability to undo and redo", .AutoSize = True,
            .Checked = m_app.Editor.MultiuserEditSessionMode = ESRI.ArcGIS.Editor.esriMultiuserEditSessionMode.esriMESMVersioned}
        AddHandler versioned.CheckedChanged, Sub() m_app.Editor.MultiuserEditSessionMode = If(versioned.Checked,
            ESRI.ArcGIS.Editor.esriMultiuserEditSessionMode.esriMESMVersioned, ESRI.ArcGIS.Editor.esriMultiuserEditSessionMode.esriMESMNonVersioned)
        Toolbar.Controls.AddRange(New Control() {addData, DataFrames, versioned})
        Dim statusStrip As New StatusStrip
        statusStrip.Items.Add(Status)
        Controls.AddRange(New Control() {View, Toolbar, statusStrip})
        m_update.Start()
    End Sub

    Public Sub AddButton(ByVal caption As String, ByVal button As ESRI.ArcGIS.Desktop.AddIns.Button)
        Dim control As New System.Windows.Forms.Button With {.Text = caption, .AutoSize = True}
        AddHandler control.Click, Sub() button.HostClick()
        m_buttons(control) = button
        Toolbar.Controls.Add(control)
        UpdateButtons()
    End Sub

    Public Sub AddExtension(ByVal name As String, ByVal extension As Extension)
        ' Extensions are switched here by a toolbar check box that shows each extension's state at
        ' load time. ArcMap switches them in its Extensions dialog.
        Dim control As New CheckBox With {.Text = name, .AutoSize = True, .Checked = extension.State = ExtensionState.Enabled}
        AddHandler control.CheckedChanged, Sub() extension.HostSetState(If(control.Checked, ExtensionState.Enabled, ExtensionState.Disabled))
        Toolbar.Controls.Add(control)
    End Sub

    ''' <summary>The data-frame box shows when there are several maps.</summary>
    Public Sub ShowMaps()
        DataFrames.Items.Clear()
        DataFrames.Items.AddRange(m_app.MxDocument.Maps.Select(Function(m) m.Name).ToArray())
        DataFrames.Visible = DataFrames.Items.Count > 1
        If DataFrames.Items.Count > 0 Then DataFrames.SelectedIndex = 0
    End Sub

    ''' <summary>Shows the focus map's layers and features, and writes the same text to standard output.</summary>
    Public Sub ShowFocusMap()
        If m_app.MxDocument.FocusMap Is Nothing Then Return
        Dim text As String = DataFile.Describe(m_app.MxDocument.FocusMap)
        View.Text = text.Replace(vbLf, vbCrLf)
        Console.Write(text)
    End Sub

    Public Shadows Sub Dock(ByVal child As Control)
        child.Dock = DockStyle.Left
        Controls.Add(child)
        View.BringToFront()
    End Sub

    Private Sub UpdateButtons() Handles m_update.Tick
        For Each button In m_buttons
            button.Value.HostUpdate()
            button.Key.Enabled = button.Value.Enabled
        Next
    End Sub

    Private Sub AddData_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dialog As New OpenFileDialog
            If dialog.ShowDialog(Me) = DialogResult.OK Then m_app.AddData(File.ReadAllLines(dialog.FileName))
        End Using
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        m_update.Stop()
        m_app.Shutdown()
        MyBase.OnFormClosed(e)
    End Sub
End Class
