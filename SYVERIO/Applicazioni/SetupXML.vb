Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports SYVERIO.Logging

Namespace Applicazioni
''' <summary>
''' Gestione file setup applicazione in 'vecchio' stile INI
''' </summary>
<System.ComponentModel.Description("Gestione file setup applicazione in 'vecchio' stile INI")>
Public Class SetupXML

  Private _NomeFileConfigurazione As String
  Private _xmlDoc As XmlDocument = Nothing

  <System.ComponentModel.Description("Tipo dell'XML")> Public ReadOnly TestoTipoXML As String = "?xml version=""1.0"" encoding=""iso-8859-1""?"
  ''' <summary>
  ''' These strings drive both the XPath queries and node creation. The text before the space is the
  ''' element name, and the text after it is the attribute name.
  ''' </summary>
  <System.ComponentModel.Description("Testo delle sezioni")> Public ReadOnly TestoSezioni As String = "sections"
  <System.ComponentModel.Description("Testo della sezione")> Public ReadOnly TestoSezione As String = "section name"
  <System.ComponentModel.Description("Testo della chiave")> Public ReadOnly TestoChiave As String = "item key"
  <System.ComponentModel.Description("Testo del valore")> Public ReadOnly TestoValore As String = "value"

  Private Sub Logga(ByVal ex As Exception)
    ' The error log sits next to the settings file with ".log" appended and is capped at 100 KB.
    Dim log As New SYVERIO.Logging.LogTestuale(_NomeFileConfigurazione & ".log", 100)
    log.Scrivi(ex.Message)
  End Sub

  ''' <summary>
  ''' An XPath literal for a section or key name. XPath has no escape for its quotes, so a name with
  ''' apostrophes is put in double quotes, and one with both is joined with concat(), e.g. a'b"c
  ''' gives concat('a', "'", 'b"c').
  ''' </summary>
  Private Shared Function LetteraleXPath(ByVal Nome As String) As String
    If Not Nome.Contains("'") Then Return "'" & Nome & "'"
    If Not Nome.Contains("""") Then Return """" & Nome & """"
    Return "concat('" & Nome.Replace("'", "', ""'"", '") & "')"
  End Function

  ''' <summary>
  ''' Il nome del file di setup è quello dell'applicazione con '.XML' finale
  ''' </summary>
  ''' <param name="NomeApplicazione">Il nome dell'applicazione, completo del percorso</param>
  <System.ComponentModel.Description("Il nome del file di setup è quello dell'applicazione con '.XML' finale")> _
  Public Sub New(ByVal NomeApplicazione As String)
    ' The full application path gets ".xml" appended, e.g. "prog.exe" becomes "prog.exe.xml".
    _NomeFileConfigurazione = NomeApplicazione & ".xml"    'il nome  dell'applicazione già include il percorso
    ApriFile()
  End Sub

  ''' <summary>
  ''' Il nome del file di setup è come specificato
  ''' </summary>
  ''' <param name="NomeApplicazione">Il nome dell'applicazione, completo del percorso</param>
  ''' <param name="NomeFileConfigurazione">Il nome del file di configurazione, completo del percorso</param>
  <System.ComponentModel.Description("Il nome del file di setup è come specificato")> _
  Public Sub New(ByVal NomeApplicazione As String, ByVal NomeFileConfigurazione As String)
    'se NomeFileConfigurazione ha il percorso, lo prendo in considerazione, altrimenti lo aggiungo da solo
    If NomeFileConfigurazione.IndexOf("\") >= 0 Then
      _NomeFileConfigurazione = NomeFileConfigurazione
    Else
      Try
        Dim FileApplicazione As System.IO.FileInfo = New FileInfo(NomeApplicazione)
        _NomeFileConfigurazione = FileApplicazione.DirectoryName & _
          "\" & _
          NomeFileConfigurazione
      Catch ex As Exception
        Throw
      End Try
    End If
    ApriFile()
  End Sub

  Private Sub ApriFile()
    Dim reader As XmlTextReader = Nothing
    Try
      reader = New XmlTextReader(_NomeFileConfigurazione)
      ' With no resolver, no external DTDs or entities are fetched while loading.
      reader.XmlResolver = Nothing
      _xmlDoc = New XmlDocument()
      _xmlDoc.Load(reader)
      reader.Close()
    Catch ex As Exception
      Logga(ex)
      ' A file that exists but cannot be parsed is renamed to ".err", replacing any earlier copy,
      ' so the next write starts a new document. A missing file leaves an empty document.
      Try
        If File.Exists(_NomeFileConfigurazione) Then
          ' The reader still holds the file open, and it must be closed before the move.
          reader.Close()
          Dim Conserva As String = _NomeFileConfigurazione & ".err"
          If File.Exists(Conserva) Then
            File.Delete(Conserva)
          End If
          File.Move(_NomeFileConfigurazione, Conserva)
        End If
      Catch ex2 As Exception
        Logga(ex2)
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Ritorna il valore della chiave specificata
  ''' </summary>
  ''' <param name="Sezione">La sezione del file INI</param>
  ''' <param name="Chiave">La chiave</param>
  ''' <returns>Il valore della chiave specificata</returns>
  <System.ComponentModel.Description("Ritorna il valore della chiave specificata")> _
  Public Function LeggiChiave(ByVal Sezione As String, _
                              ByVal Chiave As String) As String
    Dim xmlNode As XmlNode
    Dim xmlSectionRoot As XmlNode = Nothing
    If _xmlDoc IsNot Nothing Then
      ' Replacing the space with "[@" turns "section name" into a predicate, e.g. section "Db"
      ' gives "//section[@name='Db']".
      xmlSectionRoot = _xmlDoc.SelectSingleNode("//" & TestoSezione.Replace(" ", "[@") & "=" & LetteraleXPath(Sezione) & "]")
    End If

    ' A missing section or key yields String.Empty, which cannot be told apart from a stored empty
    ' value. The overload below substitutes the default in both cases.
    If xmlSectionRoot Is Nothing Then
      Return String.Empty
    Else
      xmlNode = xmlSectionRoot.SelectSingleNode("descendant::" & TestoChiave.Replace(" ", "[@") & "=" & LetteraleXPath(Chiave) & "]")
      If xmlNode Is Nothing Then
        Return String.Empty
      Else
        Return xmlNode.Attributes(TestoValore).Value
      End If
    End If
  End Function

  ''' <summary>
  ''' Ritorna il valore della chiave specificata; il valore di default se non esiste
  ''' </summary>
  ''' <param name="Sezione">La sezione del file INI</param>
  ''' <param name="Chiave">La chiave</param>
  ''' <param name="ValoreDefault">Il valore di default</param>
  ''' <returns>Il valore della chiave specificata; il valore di default se non esiste</returns>
  <System.ComponentModel.Description("Ritorna il valore della chiave specificata; il valore di default se non esiste")> _
  Public Function LeggiChiave(ByVal Sezione As String, _
                              ByVal Chiave As String, _
                              ByVal ValoreDefault As Object) As String
    Dim Ris As String = LeggiChiave(Sezione, Chiave)
    If Ris = String.Empty Then Ris = CStr(ValoreDefault)
    Return Ris
  End Function

  ''' <summary>
  ''' Scrive il valore nella chiave specificata 
  ''' </summary>
  ''' <param name="Sezione">La sezione del file INI</param>
  ''' <param name="Chiave">La chiave</param>
  ''' <param name="Valore">Il valore</param>
  <System.ComponentModel.Description("Scrive il valore nella chiave specificata")> _
  Public Sub ScriviChiave(ByVal Sezione As String, _
                          ByVal Chiave As String, _
                          ByVal Valore As Object)
    ' An empty document, e.g. after a missing or renamed file, gets a declaration and an empty
    ' "sections" root before the first key is added.
    If _xmlDoc.DocumentElement Is Nothing Then
      Try
        _xmlDoc.LoadXml("<" & TestoTipoXML & ">" & ControlChars.CrLf & _
                        ControlChars.CrLf & _
                        "<" & TestoSezioni & ">" & ControlChars.CrLf & _
                        "</" & TestoSezioni & ">" & ControlChars.CrLf)
      Catch ex As Exception
        Logga(ex)
      End Try
    End If

    Dim ElementoRadice As XmlElement
    Dim xe, xml As XmlNode
    Dim xa As XmlAttribute
    xml = _xmlDoc.SelectSingleNode("//" & TestoSezione.Replace(" ", "[@") & "=" & LetteraleXPath(Sezione) & "]")
    If xml Is Nothing Then
      Try
        xml = _xmlDoc.CreateNode(XmlNodeType.Element, TestoSezione.Split(" "c)(0), String.Empty)
        xa = _xmlDoc.CreateAttribute(TestoSezione.Split(" "c)(1))
        xa.Value = Sezione
        xml.Attributes.SetNamedItem(xa)
        ElementoRadice = _xmlDoc.DocumentElement()
        ElementoRadice.AppendChild(xml)
      Catch ex As Exception
        Logga(ex)
      End Try
    End If
    ' The descendant axis is rooted at this section, so the same key in different sections stays
    ' separate.
    xe = xml.SelectSingleNode("descendant::" & TestoChiave.Replace(" ", "[@") & "=" & LetteraleXPath(Chiave) & "]")
    If xe Is Nothing Then
      Try
        xe = _xmlDoc.CreateNode(XmlNodeType.Element, TestoChiave.Split(" "c)(0), String.Empty)
        xa = _xmlDoc.CreateAttribute(TestoChiave.Split(" "c)(1))
        xa.Value = Chiave
        xe.Attributes.SetNamedItem(xa)
        xa = _xmlDoc.CreateAttribute(TestoValore)
        xa.Value = CStr(Valore)
        xe.Attributes.SetNamedItem(xa)
        xml.AppendChild(xe)
      Catch ex As Exception
        Logga(ex)
      End Try
    Else
      ' For an existing key, only its value attribute is overwritten.
      xe.Attributes(TestoValore).Value = CStr(Valore)
    End If

    Try
      ' Every write saves the whole document at once. Failures are logged to the side file and are
      ' not thrown to the caller.
      _xmlDoc.Save(_NomeFileConfigurazione)
    Catch ex As Exception
      Logga(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Elimina la chiave specificata
  ''' </summary>
  ''' <param name="Sezione">La sezione del file INI</param>
  ''' <param name="Chiave">La chiave</param>
  <System.ComponentModel.Description("Elimina la chiave specificata")> _
  Public Sub EliminaChiave(ByVal Sezione As String, _
                           ByVal Chiave As String)
    Dim xe As XmlNode
    Dim xml As XmlNode = Nothing
    If _xmlDoc IsNot Nothing Then
      xml = _xmlDoc.SelectSingleNode("//" & TestoSezione.Replace(" ", "[@") & "=" & LetteraleXPath(Sezione) & "]")
    End If
    If xml IsNot Nothing Then
      Try
        xe = xml.SelectSingleNode("descendant::" & TestoChiave.Replace(" ", "[@") & "=" & LetteraleXPath(Chiave) & "]")
        If xe IsNot Nothing Then
          xml.RemoveChild(xe)
          ' The file is saved only when a key was removed. An emptied section stays in the
          ' document.
          _xmlDoc.Save(_NomeFileConfigurazione)
        End If
      Catch ex As Exception
        Logga(ex)
      End Try
    End If
  End Sub

End Class
End Namespace
