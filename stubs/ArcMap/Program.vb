' Stands in for ArcMap's start: ArcMap <data file> <add-in library>.
Imports System.IO
Imports System.Windows.Forms

Public Module Program
    <STAThread>
    Public Sub Main(ByVal args As String())
        Dim app As New ArcMapApplication
        app.LoadData(File.ReadAllLines(args(0)))
        app.LoadAddIn(args(1))
        Application.Run(app.MainWindow)
    End Sub
End Module
