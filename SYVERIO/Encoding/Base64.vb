Namespace Encoding
''' <summary>
''' Codifica da e per il 'Base64'
''' </summary>
<System.ComponentModel.Description("Codifica da e per il 'Base64'")>
Public Class Base64
  ''' <summary>
  ''' Converte la stringa passata in ingresso con l'encode Base64
  ''' </summary>
  <System.ComponentModel.Description("Converte la stringa passata in ingresso con l'encode Base64")> _
  Public Shared Function StringToBase64(ByVal Stringa As String) As String
    ' UTF-8 keeps every character and gives ASCII text its plain ASCII bytes.
    Dim s As New System.Text.UTF8Encoding()
    Dim bin As Byte() = s.GetBytes(Stringa)
    Return System.Convert.ToBase64String(bin)
  End Function
  ''' <summary>
  ''' Converte la stringa passata in ingresso dall'encode Base64
  ''' </summary>
  <System.ComponentModel.Description("Converte la stringa passata in ingresso dall'encode Base64")> _
  Public Shared Function Base64ToString(ByVal Stringa As String) As String
    Dim s As New System.Text.UTF8Encoding()
    ' Input that is not valid Base64 throws FormatException; it is not caught here.
    Dim bin As Byte() = System.Convert.FromBase64String(Stringa)
    Return s.GetString(bin)
  End Function
End Class
End Namespace
