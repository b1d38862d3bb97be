' Backs up every company database listed in the company registry. On activation, the form reads
' link_programma from cogedatiazienda in id order, probes each listed database through the shared
' Cn connection, and appends a BACKUP DATABASE statement for each database that opens.
' CreaEseguiSpBackup then puts the whole batch into a stored procedure in master and runs it.
' Stringa, Nome_Db, Cn and Cn_Aziende are module-level globals shared with the other modules.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class Avvio_Azienda
    Inherits System.Windows.Forms.Form
    ' Declare the API before using it
    Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer


    Private Sub Combo3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo3.KeyPress
        ' Enter (13) or Tab (9) moves focus to newDatabase, and the character is still passed on
        ' to the combo.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            newDatabase.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Avvio_Azienda_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Dim Rs As Recordset
        Dim DataOggi As Date
        Dim Sql As String
        Dim Return_Renamed As Boolean
        ' Stringa is the shared connection string: the Leggi_Server prefix plus a database clause,
        ' rebuilt before each Open.
        Stringa = Leggi_Server() & "DATABase=cogedatiazienda"
        Rs = New Recordset
        Cn_Aziende.Open(Stringa)
        Rs.Open("select * from link_programma Order by id", Cn_Aziende, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Sql = ""
        Do While Not Rs.EOF
            ' Rows are processed only when IsNt rejects the current combo text; the combo then
            ' shows each company as it is reached.
            If IsNt(Combo3.Text) Then
            Else
                Combo3.Text = Rs.Fields("NomeAzienda").Value
                Refresh()
                Nome_Db = Rs.Fields("dbname").Value

                If IsNt(Nome_Db) Then
                Else
                    Stringa = Leggi_Server() & "DATABase=" & Nome_Db
                    Err.Clear()
                    On Error Resume Next
                    ' The Open is only a probe: any failure is captured in Return_Renamed so that
                    ' databases which cannot be opened are skipped silently.
                    Cn.Open(Stringa)
                    Return_Renamed = (Err.Number <> 0)
                    On Error GoTo 0
                    If Return_Renamed Then
                    Else
                        ' Closing at once leaves Cn free for the next row and for
                        ' CreaEseguiSpBackup, which reopens it on master.
                        Cn.Close()
                        DataOggi = Today
                        ' For example, dbname Vendite gives "BckVendite_" plus the GiornoSettimana
                        ' value; INIT lets a later run with the same name overwrite that file.
                        newDatabase.Text = "Bck" & Nome_Db & "_" & GiornoSettimana(DataOggi)
                        newDatabase.Text = Controlla_stringa(newDatabase.Text)
                        If IsNt(newDatabase.Text) Then
                        Else
                            newDatabase.Refresh()
                            ' Only names that still begin with "bck" in any case after
                            ' Controlla_stringa are queued for backup.
                            If (Strings.Left(LCase(newDatabase.Text), 3) = "bck") Then
                                Sql = Sql & vbCrLf
                                Sql = Sql & "BACKUP DATABASE ["
                                ' The name is bracket-quoted with ] doubled, so a]b becomes
                                ' [a]]b]; quotes in literals are doubled the same way.
                                Sql = Sql & Replace(Nome_Db, "]", "]]")
                                Sql = Sql & "] TO  DISK = N'C:\Coge\Backup\" & Replace(newDatabase.Text, "'", "''") & ".bak' "
                                Sql = Sql & vbCrLf & "WITH NOFORMAT, " & _
                                      " INIT, " & _
                                      " NAME = N'" & Replace(Nome_Db, "'", "''") & "-Completo Database Backup', " & _
                                      "SKIP, NOREWIND, NOUNLOAD, " & _
                                      " STATS = 10"
                                Sql = Sql & vbCrLf
                                On Error Resume Next
                            End If
                        End If
                    End If
                End If

            End If

            Rs.MoveNext()
        Loop
        Rs.Close()
        Cn_Aziende.Close()
        ' All queued statements run as one batch, after which the application ends.
        Call CreaEseguiSpBackup(Sql)
        End
    End Sub
    Public Sub CreaEseguiSpBackup(ByRef Comando As String)
        Dim Sql As String
        Stringa = Leggi_Server() & "DATABase=Master"
        Dim Rs As New ADODB.Recordset

        Cn.Open(Stringa)

        On Error Resume Next
        ' The drop runs under Resume Next so that a missing procedure on the first run does not
        ' stop the recreation.
        Sql = vbCrLf & " DROP PROCEDURE [Sp_BackupCogeDati]"
        Cn.Execute(Sql)
        ' From here, any error shows its description and passes the batch to SalvaInTxtComando.
        On Error GoTo L0
        Sql = vbCrLf
        Sql = Sql & "CREATE PROCEDURE [Sp_BackupCogeDati]" & vbCrLf
        Sql = Sql & "AS " & vbCrLf
        Sql = Sql & "BEGIN " & vbCrLf
        Sql = Sql & Comando & vbCrLf
        Sql = Sql & "End " & vbCrLf
        Cn.Execute(Sql)
        Cn.Execute("[Sp_BackupCogeDati]")
        Cn.Close()
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(Comando)
    End Sub
End Class
