Imports System.Globalization
Imports System.Reflection
Imports ArcMap
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Desktop.AddIns.ExtensionState
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' One ArcMap stand-in for the whole run, loaded as the program loads it: the add-in caches the
''' application and its dockable window for as long as the process lives, as in ArcMap.
''' </summary>
Public Module Host
    Private s_app As ArcMapApplication

    Public ReadOnly Property App As ArcMapApplication
        Get
            If s_app Is Nothing Then
                s_app = New ArcMapApplication
                s_app.LoadData({"map Empty"})
                s_app.LoadAddIn(GetType(Ms3DExt).Assembly.Location)
                s_app.MainWindow.Show()
            End If
            Return s_app
        End Get
    End Property

    Public ReadOnly Property Extension As ESRI.ArcGIS.Desktop.AddIns.Extension
        Get
            Return App.Extensions(MsTo3D.My.ThisAddIn.IDs.Ms3DExt)
        End Get
    End Property

    ''' <summary>
    ''' Makes the data file's lines the document's maps, with the extension enabled, the editor not
    ''' editing and the dockable window shown with its first settings.
    ''' </summary>
    Public Sub Load(ByVal ParamArray lines As String())
        If App.Editor.EditState = esriEditState.esriStateEditing Then App.Editor.StopEditing(True)
        App.Editor.MultiuserEditSessionMode = esriMultiuserEditSessionMode.esriMESMVersioned
        App.LoadData(lines)
        Extension.HostSetState(Enabled)
        Ms3DExt.GetMs3DWindow().Show(True)
        Find("rb3D").Checked = True
        Find("tbxMultiply").Text = "1"
        Find("tbxOffset").Text = "0"
        For Each box As String In {"cbxIgnoreGaps", "cbxWDir", "cbxSelected"}
            Find(box).Checked = True
        Next
    End Sub

    ''' <summary>A control of the dockable window, by its name.</summary>
    Public Function Find(ByVal name As String) As Object
        Return CType(Ms3DExt.GetMs3DWindow(), DockWindow).Child.Controls.Find(name, True)(0)
    End Function

    Public Function Layer(ByVal name As String) As FeatureLayer
        Dim layers As IEnumLayer = App.MxDocument.FocusMap.Layers(Nothing)
        Dim found As ILayer = layers.Next()
        Do Until found.Name = name
            found = layers.Next()
        Loop
        Return found
    End Function

    ''' <summary>The M values of a feature's vertices, rounded, in digitized order.</summary>
    Public Function Ms(ByVal layerName As String, ByVal oid As Integer) As String
        Dim row As DataRow = CType(Layer(layerName).FeatureClass, FeatureClass).Table.Select("OBJECTID = " & oid)(0)
        Return String.Join(" ", CType(row("SHAPE"), Polyline).Parts.SelectMany(Function(p) p).Select(Function(v) Math.Round(v.M, 4).ToString(CultureInfo.InvariantCulture)))
    End Function
End Module

''' <summary>
''' While it runs, answers each dialog that opens: records its message and clicks the next of the
''' given buttons; a message box with no answer left gets its last button.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_answers As Queue(Of String)
    Private WithEvents m_timer As New Timer With {.Interval = 1}

    Public Sub New(ByVal ParamArray answers As String())
        m_answers = New Queue(Of String)(answers)
        m_timer.Start()
    End Sub

    Private Sub Answer() Handles m_timer.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim buttons As List(Of Button) = form.Controls.OfType(Of Button)().Where(Function(b) b.Visible).ToList()
            Dim message As Object = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(form)
            Dim button As Button = buttons.FirstOrDefault(Function(b) m_answers.Count > 0 AndAlso b.Text = m_answers.Peek())
            If button Is Nothing AndAlso m_answers.Count = 0 AndAlso message IsNot Nothing Then button = buttons.Last()
            If button Is Nothing Then Continue For
            If m_answers.Count > 0 Then m_answers.Dequeue()
            Messages.Add(If(message, form.Text))
            button.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
    End Sub
End Class
