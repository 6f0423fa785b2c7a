' Stand-in for ArcObjects' Editor and Location libraries (ArcMap's editor extension); ArcMap can't be had here.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Editor

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum

    Public Enum esriMultiuserEditSessionMode
        esriMESMVersioned = 0
        esriMESMNonVersioned = 1
    End Enum

    Public Interface IEditor3
        Function EditState() As esriEditState
        ReadOnly Property EditWorkspace As IWorkspace
        Sub StartEditing(ByVal workspace As IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
        Sub AbortOperation()
        Sub EnableUndoRedo(ByVal enabled As Boolean)
        ReadOnly Property HasEdits As Boolean
    End Interface

    Public Interface IEditProperties3
        Property MultiuserEditSessionMode As esriMultiuserEditSessionMode
    End Interface

    ''' <summary>Edits one workspace at a time; an aborted operation, and a session stopped
    ''' without saving, put back the shapes from before it.</summary>
    Public Class EditorClass
        Implements IEditor3, IEditProperties3
        Private m_workspace As Workspace
        Private m_sessionShapes As Dictionary(Of DataRow, Object)
        Private m_operationShapes As Dictionary(Of DataRow, Object)

        ''' <summary>The names of the stopped operations, the latest last.</summary>
        Public ReadOnly Operations As New List(Of String)
        ''' <summary>Raised when an operation stops or aborts and when editing stops.</summary>
        Public Event Changed()

        ''' <summary>
        ''' The mode is only stored, and no member of this class reads it. ArcMap uses it when
        ''' editing starts on an enterprise geodatabase to choose between versioned and
        ''' non-versioned editing.
        ''' </summary>
        Public Property MultiuserEditSessionMode As esriMultiuserEditSessionMode Implements IEditProperties3.MultiuserEditSessionMode
        Public ReadOnly Property HasEdits As Boolean Implements IEditor3.HasEdits

        Public Function EditState() As esriEditState Implements IEditor3.EditState
            Return If(m_workspace Is Nothing, esriEditState.esriStateNotEditing, esriEditState.esriStateEditing)
        End Function

        Public ReadOnly Property EditWorkspace As IWorkspace Implements IEditor3.EditWorkspace
            Get
                Return m_workspace
            End Get
        End Property

        Public Sub StartEditing(ByVal workspace As IWorkspace) Implements IEditor3.StartEditing
            m_workspace = workspace
            m_sessionShapes = m_workspace.CopyShapes()
            _HasEdits = False
        End Sub

        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor3.StopEditing
            If Not saveChanges Then m_workspace.PutBack(m_sessionShapes)
            m_workspace = Nothing
            RaiseEvent Changed()
        End Sub

        Public Sub StartOperation() Implements IEditor3.StartOperation
            m_operationShapes = m_workspace.CopyShapes()
            m_workspace.IsInEditOperation = True
        End Sub

        Public Sub StopOperation(ByVal menuText As String) Implements IEditor3.StopOperation
            If Not m_workspace.IsInEditOperation Then Throw New System.Runtime.InteropServices.COMException("No edit operation is open.", &H8000FFFF)
            m_workspace.IsInEditOperation = False
            Operations.Add(menuText)
            _HasEdits = True
            RaiseEvent Changed()
        End Sub

        Public Sub AbortOperation() Implements IEditor3.AbortOperation
            m_workspace.PutBack(m_operationShapes)
            m_workspace.IsInEditOperation = False
            RaiseEvent Changed()
        End Sub

        ''' <summary>
        ''' The body is empty, so the call changes nothing here, and this class has no undo or redo
        ''' at all. In ArcMap, EnableUndoRedo(False) keeps later operations off the undo stack.
        ''' </summary>
        Public Sub EnableUndoRedo(ByVal enabled As Boolean) Implements IEditor3.EnableUndoRedo
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Location
    ''' <summary>Implemented by a feature class of route events.</summary>
    Public Interface IRouteEventSource
    End Interface
End Namespace
