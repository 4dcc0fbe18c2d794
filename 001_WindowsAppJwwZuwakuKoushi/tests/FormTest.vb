''' <summary>
''' What each form test stands on: a folder of its own for the data files, and the forms it
''' showed. Both go when the test ends.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly Shown As New List(Of Form)

    Protected Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Protected Function Place(name As String, ParamArray lines() As String) As String
        Dim target = Path.Combine(Folder, name)
        File.WriteAllLines(target, lines)
        Return target
    End Function

    ''' <summary>Places the copy of a data file that the build put beside the program.</summary>
    Protected Function PlaceShipped(name As String) As String
        Return Place(name, File.ReadAllLines(Path.Combine(AppContext.BaseDirectory, name)))
    End Function

    Protected Function Written() As String()
        Return File.ReadAllLines(Hairetsu.sFilePathJ)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form In Shown
            form.Dispose()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
