Imports System.IO

''' <summary>
''' A test with a temporary folder of its own, deleted after it.
''' </summary>
Public MustInherit Class ProvaInCartella
    Implements IDisposable

    Protected ReadOnly Cartella As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Cartella, True)
    End Sub

End Class
