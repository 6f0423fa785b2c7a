' Stand-in for ArcObjects' esriSystem, Display and ADF libraries; ArcGIS can't be had here.
Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>
    ''' Imitates a few esriSystem, Display and ADF types. SetClass is a list read forward through
    ''' Next until Reset, CancelTracker pumps window messages before answering, and ComReleaser only
    ''' collects objects.
    ''' </summary>
    Public Interface UID
        Property Value As String
    End Interface

    Public Class UIDClass
        Implements UID
        Public Property Value As String Implements UID.Value
    End Class

    Public Interface ISet
        Sub Add(ByVal obj As Object)
        Sub Reset()
        Function [Next]() As Object
        ReadOnly Property Count As Integer
    End Interface

    Public Class SetClass
        Implements ISet
        Private ReadOnly m_items As New List(Of Object)
        Private m_next As Integer

        Public Sub Add(ByVal obj As Object) Implements ISet.Add
            m_items.Add(obj)
        End Sub

        Public Sub Reset() Implements ISet.Reset
            m_next = 0
        End Sub

        Public Function [Next]() As Object Implements ISet.Next
            If m_next >= m_items.Count Then Return Nothing
            m_next += 1
            Return m_items(m_next - 1)
        End Function

        Public ReadOnly Property Count As Integer Implements ISet.Count
            Get
                Return m_items.Count
            End Get
        End Property
    End Class

    Public Interface ITrackCancel
        Function [Continue]() As Boolean
        Sub Cancel()
    End Interface

    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Message As String
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Display
    ''' <summary>Continue lets pending window messages run, so a Cancel button can be clicked.</summary>
    Public Class CancelTracker
        Implements ESRI.ArcGIS.esriSystem.ITrackCancel
        Private m_cancelled As Boolean

        Public Function [Continue]() As Boolean Implements ESRI.ArcGIS.esriSystem.ITrackCancel.Continue
            System.Windows.Forms.Application.DoEvents()
            Return Not m_cancelled
        End Function

        Public Sub Cancel() Implements ESRI.ArcGIS.esriSystem.ITrackCancel.Cancel
            m_cancelled = True
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF
    ''' <summary>There is no COM here: the releaser only tracks what it was given.</summary>
    Public Class ComReleaser
        Implements IDisposable
        Private ReadOnly m_objects As New List(Of Object)

        Public Sub ManageLifetime(ByVal obj As Object)
            m_objects.Add(obj)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            m_objects.Clear()
        End Sub
    End Class
End Namespace
