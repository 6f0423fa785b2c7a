' Holds fixed identity strings for the add-in (name, ID, company, version, description, author and
' date) as read-only properties, plus a nested IDs class that names its button, two extensions and
' dockable window. ToUID wraps any identifier string in a UID object so it can be passed where the
' ArcGIS framework expects a UID.
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF
Namespace My
Module ThisAddIn

    Friend ReadOnly Property Name() As String
        Get
            Return "MsTo3D"
        End Get
    End Property

    Friend ReadOnly Property AddInID() As String
        Get
            Return "{6bf4da80-2987-4854-87fd-76580e5bc2c3}"
        End Get
    End Property

    Friend ReadOnly Property Company() As String
        Get
            Return "Velsavia"
        End Get
    End Property

    Friend ReadOnly Property Version() As String
        Get
            Return "1.0"
        End Get
    End Property

    Friend ReadOnly Property Description() As String
        Get
            Return "Measures to 3D Lengths"
        End Get
    End Property

    Friend ReadOnly Property Author() As String
        Get
            Return "obnoren"
        End Get
    End Property

    Friend ReadOnly Property [Date]() As String
        Get
            Return "11/26/2011"
        End Get
    End Property

    ''' <summary>
    ''' Builds a new UID on every call and sets its Value to the given string, for example
    ''' ToUID(IDs.Ms3DExt).
    ''' </summary>
    Friend Function ToUID(ByVal id As String) As UID
        Dim uidObject As UID = New UIDClass()
        uidObject.Value = id
        Return uidObject
    End Function

    ''' <summary>
    ''' Each property returns a constant of the form prefix_MsTo3D_component, whose middle part
    ''' matches Name above.
    ''' </summary>
    Friend Class IDs

        'class to store ids
        Friend Shared ReadOnly Property Ms3DBtn() As String
            Get
                Return "Velsavia_MsTo3D_Ms3DBtn"
            End Get
        End Property

        Friend Shared ReadOnly Property Ms3DExt() As String
            Get
                Return "Velsavia_MsTo3D_Ms3DExt"
            End Get
        End Property

        Friend Shared ReadOnly Property baseExt() As String
            Get
                Return "Velsavia_MsTo3D_baseExt"
            End Get
        End Property

        Friend Shared ReadOnly Property Ms3DDockWin() As String
            Get
                Return "Velsavia_MsTo3D_Ms3DDockWin"
            End Get
        End Property

    End Class
End Module
End Namespace
