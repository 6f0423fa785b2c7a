Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework


Namespace My
Module ArcMap
    Private s_app As IApplication
    Private s_docEvent As IDocumentEvents_Event


    ''' <summary>
    ''' Gets the IApplication interface of the ArcMap instance.
    ''' </summary>
    Public ReadOnly Property Application() As IApplication
        Get
            ' Caches only a non-null result; before a hook is registered this returns Nothing and
            ' the lookup is retried on the next call.
            If s_app Is Nothing Then
                s_app = TryCast(My.Internal.AddInStartupObject.GetHook(Of IMxApplication)(), IApplication)
            End If
            Return s_app
        End Get
    End Property

    ''' <summary>
    ''' Gets the IMxDocument interface of the current ArcMap document.
    ''' </summary>
    Public ReadOnly Property Document() As IMxDocument
        Get
            If Application IsNot Nothing Then
                ' Nothing when there is no application yet or its document is not an IMxDocument.
                Return TryCast(Application.Document, IMxDocument)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets the IMxApplication interface of this ArcMap instance.
    ''' </summary>
    Public ReadOnly Property ThisApplication() As IMxApplication
        Get
            Return TryCast(Application, IMxApplication)
        End Get
    End Property

    ''' <summary>
    ''' Gets the IDockableWindowManager interface of the current ArcMap application.
    ''' </summary>
    Public ReadOnly Property DockableWindowManager() As IDockableWindowManager
        Get
            ' TryCast yields Nothing instead of throwing when the application lacks this
            ' interface.
            Return TryCast(Application, IDockableWindowManager)
        End Get
    End Property

    ''' <summary>
    ''' Gets the IDocumentEvents_Event interface of the current ArcMap document.
    ''' </summary>
    Public ReadOnly Property Events() As IDocumentEvents_Event
        Get
            ' Re-read on every call so it follows the current document; handlers attached to an
            ' earlier result stay on that object.
            s_docEvent = TryCast(Document, IDocumentEvents_Event)
            Return s_docEvent
        End Get
    End Property
End Module
End Namespace
