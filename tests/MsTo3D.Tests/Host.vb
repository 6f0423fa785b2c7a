Imports ArcMap
Imports ESRI.ArcGIS.Desktop.AddIns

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
                s_app.LoadData({"workspace w remote 15", "layer L w polyline ZM projected Meter Meter"})
                s_app.LoadAddIn(GetType(Ms3DExt).Assembly.Location)
            End If
            Return s_app
        End Get
    End Property

    Public ReadOnly Property Extension As Extension
        Get
            Return App.Extensions(MsTo3D.My.ThisAddIn.IDs.Ms3DExt)
        End Get
    End Property
End Module
