' Keeps a size-capped text log. Scrivi appends a timestamped line, and once the file reaches the
' limit it rewrites the file keeping only its newest half, after the header if one was given.
' Cancella deletes the file and Visualizza opens it in an external viewer on a separate thread.
' Cancellato and Riorganizzato signal deletion and trimming. Each call opens and closes the file,
' so no handle is held between calls.
Option Strict On
Namespace Logging
''' <summary>
''' Logga su file di testo con data e orario di scrittura
''' </summary>
<System.ComponentModel.Description("Logga su file di testo con data e orario di scrittura")> _
Public Class LogTestuale
  Const VisualizzatoreDiDefault As String = "Notepad.exe"
  Private tVisualizzazione As Threading.Thread

#Region "Propietà"
  Private m_Nome As String
  Private m_MaxDimensione As Integer
  Private m_Visualizzatore As String = VisualizzatoreDiDefault
  ''' <summary>
  ''' vbNullChar marks "no header". The header is written only when this differs, so the
  ''' constructors without Intestazione never write one.
  ''' </summary>
  Private m_Intestazione As String = vbNullChar
#End Region

#Region "Public Methods"
  <System.ComponentModel.Description("Cancella il file di log")> _
  Public Sub Cancella()
    ' The event is raised only when a file was actually deleted.
    If IO.File.Exists(m_Nome) Then
      Kill(m_Nome)
      RaiseEvent Cancellato(Me, New System.EventArgs)
    End If
  End Sub

  <System.ComponentModel.Description("Scrive il testo passato in ingresso nel file di log; vengo anche inserite data e orario di scrittura")> _
  Public Sub Scrivi(ByVal Testo As String)
    Dim w As IO.StreamWriter = New IO.StreamWriter(m_Nome, True, System.Text.Encoding.Default)
    ' The writer appends, so the stream length is zero only for a new or empty file. The header
    ' therefore goes only at the top of the file.
    If w.BaseStream.Length = 0 AndAlso m_Intestazione <> vbNullChar Then
      w.WriteLine(m_Intestazione)
    End If
    Dim DataOraCorrente As Date = Now
    Dim OraMinSec As String = DataOraCorrente.ToLongTimeString
    ' A long time string with a designator, such as 3:04:05 PM, gets the milliseconds before the
    ' space (3:04:05,123 PM). One without, such as 15:04:05, gets them at the end (15:04:05,123).
    Dim IndiceSpazio As Integer = OraMinSec.IndexOf(" ")
    If IndiceSpazio > 0 Then
      OraMinSec = OraMinSec.Insert(IndiceSpazio, "," & DataOraCorrente.Millisecond.ToString("000"))
    Else
      OraMinSec = OraMinSec & "," & DataOraCorrente.Millisecond.ToString("000")
    End If
    ' The day abbreviation is title-cased with the neutral culture of the current thread's
    ' language.
    Dim Cultura As New Globalization.CultureInfo(Threading.Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName)
    w.WriteLine(Cultura.TextInfo.ToTitleCase(DataOraCorrente.ToString("ddd")) & _
                " " & _
                DataOraCorrente.ToShortDateString & _
                " " & _
                OraMinSec & _
                vbTab & Testo)
    w.Close()
    If FileLen(m_Nome) >= m_MaxDimensione Then
      Dim r As New IO.StreamReader(m_Nome, System.Text.Encoding.Default, True)
      ' Only the last half of the byte limit is kept. With 100 KByte the limit is 102400, so the
      ' read starts 51200 bytes before the end.
      r.BaseStream.Seek(-(CInt(m_MaxDimensione / 2)), IO.SeekOrigin.End)
      Dim Contenuto As String = r.ReadToEnd
      r.Close()
      Kill(m_Nome)
      ' The seek can land mid-line, so everything up to and including the first line end
      ' (WriteLine's, Environment.NewLine) is dropped and the log resumes on a whole line. If there
      ' is none, IndexOf returns -1 and at most the first character is dropped.
      Contenuto = Right(Contenuto, Contenuto.Length - (Contenuto.IndexOf(Environment.NewLine) + Environment.NewLine.Length))
      ' The file was deleted and is rebuilt from scratch, so the header is written again before
      ' the kept tail.
      Dim wFinale As New IO.StreamWriter(m_Nome, True, System.Text.Encoding.Default)
      If m_Intestazione <> vbNullChar Then
        wFinale.WriteLine(m_Intestazione)
      End If
      wFinale.Write(Contenuto)
      wFinale.Close()
      RaiseEvent Riorganizzato(Me, New System.EventArgs)
    End If
  End Sub

  <System.ComponentModel.Description("Visualizza il file di log")> _
  Public Sub Visualizza()
    ' The viewer runs on its own below-normal thread, so Shell does not hold up the caller.
    tVisualizzazione = New Threading.Thread(AddressOf Visualizzazione)
    tVisualizzazione.Priority = Threading.ThreadPriority.BelowNormal
    tVisualizzazione.Start()
  End Sub

  Private Sub Visualizzazione()
    Try
      Shell(m_Visualizzatore & " """ & m_Nome & """", AppWinStyle.NormalFocus)
    Catch
      ' If the configured viewer cannot be started, it is replaced for good by Notepad and tried
      ' once more. A second failure is not caught here.
      m_Visualizzatore = VisualizzatoreDiDefault
      Shell(m_Visualizzatore & " """ & m_Nome & """", AppWinStyle.NormalFocus)
    End Try
    Threading.Thread.CurrentThread.Abort()
  End Sub

  Public Overrides Function ToString() As String
    ' The KByte figure divides the byte limit by 1024, so 102400 bytes shows as 100.
    Return "File: " & m_Nome & ControlChars.CrLf & _
           "Max dimensione: " & m_MaxDimensione.ToString("#,##0") & " Byte (" & (m_MaxDimensione / 1024).ToString("#,##0") & " KByte)" & ControlChars.CrLf & _
           "Visualizzatore: " & m_Visualizzatore & ControlChars.CrLf & _
           "Intestazione: '" & m_Intestazione & "'"
  End Function
#End Region

#Region "Costruttori"
  <System.ComponentModel.Description("Crea il file con dimensione desiderata (in KByte)")> _
  Public Sub New(ByVal NomeFile As String, ByVal MaxDimensioneFile As Integer)
    ' Zero or negative sizes are refused. The limit is given in KByte but kept in bytes.
    If MaxDimensioneFile <= 0 Then
      Throw New ArgumentOutOfRangeException("MaxDimensioneFile", "La dimesione massima del file deve essere positiva")
    End If
    m_Nome = NomeFile
    m_MaxDimensione = MaxDimensioneFile * 1024
  End Sub

  <System.ComponentModel.Description("Crea il file con dimensione (in KByte) e intestazione desiderata")> _
  Public Sub New(ByVal NomeFile As String, ByVal MaxDimensioneFile As Integer, ByVal Intestazione As String)
    Me.New(NomeFile, MaxDimensioneFile)
    m_Intestazione = Intestazione
  End Sub

  <System.ComponentModel.Description("Crea il file con dimensione (in KByte) e intestazione desiderata; per la visualizzazione sarà impiegato il programma passato in ingresso")> _
  Public Sub New(ByVal NomeFile As String, ByVal MaxDimensioneFile As Integer, ByVal Intestazione As String, ByVal Visualizzatore As String)
    Me.New(NomeFile, MaxDimensioneFile)
    m_Intestazione = Intestazione
    m_Visualizzatore = Visualizzatore
  End Sub
#End Region

#Region "Public Events"
  Public Shadows Event Cancellato(ByVal sender As Object, ByVal e As System.EventArgs)
  Public Shadows Event Riorganizzato(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

End Class
End Namespace
