' Stand-in for ArcObjects' Framework library (the ArcMap application's interfaces); ArcMap can't be had here.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Interface IDocument
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As Object
        ReadOnly Property hWnd As Integer
        ReadOnly Property StatusBar As IStatusBar
    End Interface

    Public Interface IDockableWindow
        Sub Show(ByVal show As Boolean)
        Function IsVisible() As Boolean
    End Interface

    Public Interface IDockableWindowManager
        Function GetDockableWindow(ByVal dockWindowID As UID) As IDockableWindow
    End Interface

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
    End Interface

    Public Enum esriProgressAnimationTypes
        esriDownloadFile = 1
    End Enum

    Public Interface IProgressDialog2
        Property CancelEnabled As Boolean
        Property Description As String
        Property Title As String
        Property Animation As esriProgressAnimationTypes
        Sub HideDialog()
    End Interface

    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor
    End Interface

    Public Class ProgressDialogFactory
        Implements IProgressDialogFactory

        Public Function Create(ByVal trackCancel As ITrackCancel, ByVal hWnd As Integer) As IStepProgressor Implements IProgressDialogFactory.Create
            Dim dialog As New ProgressDialog(trackCancel, Control.FromHandle(New IntPtr(hWnd)))
            dialog.Show()
            Return dialog
        End Function
    End Class

    ''' <summary>A small modeless window with the title, description, message and a Cancel button.
    ''' While it is shown, the host window takes no input, as in ArcMap during a run.</summary>
    Friend Class ProgressDialog
        Inherits Form
        Implements IStepProgressor, IProgressDialog2

        Private ReadOnly m_description As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
        Private ReadOnly m_message As New Label With {.Dock = DockStyle.Top, .AutoSize = True}
        Private ReadOnly m_cancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom, .Visible = False}
        Private ReadOnly m_host As Control

        Public Sub New(ByVal trackCancel As ITrackCancel, ByVal host As Control)
            m_host = host
            host.Enabled = False
            Width = 420 : Height = 180
            FormBorderStyle = FormBorderStyle.FixedDialog
            Controls.AddRange(New Control() {m_message, m_description, m_cancel})
            AddHandler m_cancel.Click, Sub() trackCancel.Cancel()
        End Sub

        ''' <summary>
        ''' Range and step are only stored, because this window has no progress bar, whereas
        ''' ArcMap's progress dialog shows one.
        ''' </summary>
        Public Property MinRange As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange As Integer Implements IStepProgressor.MaxRange
        Public Property StepValue As Integer Implements IStepProgressor.StepValue
        ''' <summary>
        ''' Animation is only stored and no animation is shown, whereas ArcMap's progress dialog
        ''' plays the chosen one.
        ''' </summary>
        Public Property Animation As esriProgressAnimationTypes Implements IProgressDialog2.Animation

        Public Property Message As String Implements IStepProgressor.Message
            Get
                Return m_message.Text
            End Get
            Set(ByVal value As String)
                m_message.Text = value
            End Set
        End Property

        Public Property CancelEnabled As Boolean Implements IProgressDialog2.CancelEnabled
            Get
                Return m_cancel.Visible
            End Get
            Set(ByVal value As Boolean)
                m_cancel.Visible = value
            End Set
        End Property

        Public Property Description As String Implements IProgressDialog2.Description
            Get
                Return m_description.Text
            End Get
            Set(ByVal value As String)
                m_description.Text = value
            End Set
        End Property

        Public Property Title As String Implements IProgressDialog2.Title
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Public Sub HideDialog() Implements IProgressDialog2.HideDialog
            m_host.Enabled = True
            Close()
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface

    Public Interface IMxDocument
        Inherits ESRI.ArcGIS.Framework.IDocument
        ReadOnly Property FocusMap As ESRI.ArcGIS.Carto.IMap
    End Interface

    Public Interface IDocumentEvents_Event
    End Interface
End Namespace
