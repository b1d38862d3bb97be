' Reads the local computer name on load, then, when shown, opens the CogeDatiAzienda database and
' walks its link_programma table in dbname order. For each listed company database it opens cn,
' calls IdSedeGlobal and Esegui, then closes cn so the next row can reopen it. Esegui adds three
' nullable columns to DonazioniDettagli, then calls UpdateTables and AggiungiClustered.
' CreaEseguiSpBackup wraps a command in a temporary stored procedure on master, runs it and drops
' it. After the loop the form closes and the program ends.
Imports ADODB

Friend Class Avvio
    Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    Private retval As Integer
    Private compname As String
    Public DataArchivia As Date = #12/31/2018#
    Private Sub Avvio_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        lblVersion.Text = F_Versione()
        NomePc = Space(255)
        compname = Space(255)
        ' GetComputerName writes the name into the padded buffer followed by Chr(0); with "PC01"
        ' InStr finds the null at 5 and Left keeps 4 characters.
        retval = GetComputerName(compname, 255)
        NomePcOri = Strings.Left(compname, InStr(compname, Chr(0)) - 1)
        NomePc = Strings.Left(compname, InStr(compname, Chr(0)) - 1)
        NomePc = Controlla_stringa(NomePc)
        UserName = Controlla_stringa(NomePc)
    End Sub


    Private Sub Avvio_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error GoTo errori

        Dim rs As Recordset

        Dim Sql_Sede As String
        Dim N_Db_Sede As String
        Stringa = Leggi_Server()
        Label0.Text = "Start "
        Label0.Refresh()

        Dim c_cogeODBC As New Connection
        Sql_Sede = "CogeDatiAzienda"
        sql = Leggi_Server()
        S_C_sql = sql & "Database=" & Sql_Sede
        Label0.Text = Sql_Sede
        Label0.Refresh()

        Stringa = Leggi_Server()
        'Connessione al database
        cn_temp.Open(ConnTempServerRemoto)

        ' This connection reads only the company list; each company database is opened separately
        ' on cn inside the loop.
        c_cogeODBC.Open(S_C_sql)

        rs = New Recordset
        sql = "select * from link_programma "
        sql = sql & " Order by dbname"


        rs.Open(sql, c_cogeODBC, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        While Not rs.EOF
            Nome_Db = rs.Fields("dbname").Value
            Nome_Azienda = rs.Fields("nomeazienda").Value
            sql = ConnTempServerRemoto
            S_C_sql = sql & "Database=" & Nome_Db
            Label0.Text = Nome_Db
            Label0.Refresh()
            On Error GoTo errori

            ' The shared cn is reopened for each row; it must be closed before MoveNext, because
            ' ADODB will not open a connection that is already open.
            cn.Open(S_C_sql)
            IdSedeGlobal()

            Esegui()

            cn.Close()

            rs.MoveNext()
        End While

        cn_temp.Close()

fine:
        ' Closing the form and then calling End stops the whole application after a single pass
        ' over the list.
        Me.Close()
        End
errori:
        ' Any error resumes at the statement after the one that failed, so the loop goes on to
        ' the next database instead of stopping. If the company list could not be opened, the run ends.
        If rs IsNot Nothing AndAlso rs.State = ObjectStateEnum.adStateClosed Then Resume fine
        Resume Next
    End Sub
    Private Sub Esegui()
        On Error GoTo errori

        PulisciTemp()

        ' When a column already exists the ALTER fails, and Resume Next skips it, so reruns still
        ' reach UpdateTables and AggiungiClustered.
        cn.Execute("Alter table DonazioniDettagli ADD IdOrigine int null")
        cn.Execute("Alter table DonazioniDettagli ADD IdSettore int null")
        cn.Execute("Alter table DonazioniDettagli ADD IdSottotipo int null")
        UpdateTables()
        AggiungiClustered()
        Exit Sub
errori:
        Resume Next
    End Sub
    Public Sub CreaEseguiSpBackup(ByRef Comando As String)
        Dim rs As Recordset
        Dim Exec_sql As String

        Stringa = Leggi_Server() & "CommandTimeout = 600;" & "DATABase=" & "Master"
        cn_master.Open(Stringa)
        rs = New Recordset
        On Error Resume Next
        ' This drop runs under Resume Next, so it removes a procedure left over from an earlier
        ' failed run and is ignored when none exists.
        Exec_sql = "" & vbCrLf & " DROP PROCEDURE [Sp_CompactCogeDati]"
        cn_master.Execute(Exec_sql)

        On Error GoTo errori
        Exec_sql = "" & vbCrLf
        Exec_sql = Exec_sql & "CREATE PROCEDURE [Sp_CompactCogeDati]" & vbCrLf
        Exec_sql = Exec_sql & "AS " & vbCrLf
        Exec_sql = Exec_sql & "BEGIN " & vbCrLf
        ' Comando becomes the procedure body exactly as given, between BEGIN and End.
        Exec_sql = Exec_sql & Comando & vbCrLf
        Exec_sql = Exec_sql & "End " & vbCrLf


        cn_master.Execute(Exec_sql)

        cn_master.Execute("[Sp_CompactCogeDati]")

        Exec_sql = "" & vbCrLf & " DROP PROCEDURE [Sp_CompactCogeDati]"
        cn_master.Execute(Exec_sql)
        cn_master.Close()
        Exit Sub
errori:
        ' On failure the command text is saved through SalvaInTxtComando.
        SalvaInTxtComando(Comando)
        cn_master.Close()
    End Sub

End Class
