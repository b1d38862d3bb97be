' Tests program 008's setup dialog through Dialogo, on the server named in C:\coge. Each test
' prepares or drops databases with the ADODB helpers here, drives the dialog by typing, pressing
' Enter and OK, then checks the message-box texts and the rows the program left in
' CoGeDatiAzienda, CoGeDatiTemp or the restored company. Databases, backups, registry rows and
' settings files a test touches are put back or deleted in its Finally block.
Imports System.IO
Imports ADODB
Imports Xunit

Public Class InstallaDataBaseTests

    ''' <summary>Runs statements on a database of the server named in C:\coge.</summary>
    Private Shared Sub Esegui(db As String, ParamArray sql As String())
        ' Each call opens and closes its own Connection, so the statements run in order on one
        ' session and nothing stays open between calls.
        Dim c As New Connection
        c.Open(Leggi_Server() & "DATABase=" & db)
        For Each s In sql
            c.Execute(s)
        Next
        c.Close()
    End Sub

    ''' <summary>Rows of a query, each as one text of its fields.</summary>
    Private Shared Function Righe(db As String, query As String) As List(Of String)
        Dim c As New Connection, rs As New Recordset, l As New List(Of String)
        c.Open(Leggi_Server() & "DATABase=" & db)
        rs.Open(query, c, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        While Not rs.EOF
            Dim f As New List(Of String)
            For i = 0 To rs.Fields.Count - 1
                ' DBNull becomes an empty text, so a row with idsede 2 and a NULL city reads "2|".
                f.Add(CStr(If(IsDBNull(rs.Fields(i).Value), "", rs.Fields(i).Value)))
            Next
            l.Add(String.Join("|", f))
            rs.MoveNext()
        End While
        rs.Close()
        c.Close()
        Return l
    End Function

    Private Shared Sub Elimina(db As String)
        ' The IF EXISTS guard lets this run whether or not the database is there, so tests call it
        ' both before creating a database and in Finally.
        Esegui("master", "IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & db & "') DROP DATABASE [" & db & "]")
    End Sub

    ''' <summary>A company database with its office row in sede, backed up as 001's backup does it.</summary>
    Private Shared Function Azienda(db As String, idsede As Integer, città As String) As String
        Esegui("master", "CREATE DATABASE [" & db & "]")
        Esegui(db, "create table sede (idsede int, città nvarchar(50))", "insert into sede values (" & idsede & ", '" & città & "')")
        ' INIT overwrites any earlier backup set in the same Bck file; the full path returned is
        ' what the dialog's open-file box is given.
        Esegui("master", "BACKUP DATABASE [" & db & "] TO DISK = N'C:\Coge\Backup\Bck" & db & ".bak' WITH NOFORMAT, INIT, NAME = N'" & db & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD, STATS = 10")
        Return Path.GetFullPath("C:/coge/Backup/Bck" & db & ".bak")
    End Function

    ''' <summary>Names the company, gives the database name and presses OK.</summary>
    Private Shared Sub Installa(d As Dialogo, nome As String)
        d.Scrivi("Nome", nome)
        d.Scrivi("newDatabase", "CogeDati" & nome)
        ' Enter runs newDatabase's KeyPress handler as a user's Enter would, before OK is pressed.
        d.Invio("newDatabase")
        d.Premi("cmdOK")
    End Sub

    ' I-3: the dialog's start makes the company registry and the work database on the server.
    <Fact>
    Public Sub L_avvio_crea_CoGeDatiAzienda_e_CoGeDatiTemp()
        ' Both are dropped first, so any rows found afterwards were made by the dialog's start.
        Elimina("CoGeDatiTemp")
        Elimina("CoGeDatiAzienda")
        Using d As New Dialogo()
            Assert.Empty(Righe("CoGeDatiAzienda", "select dbname from link_programma"))
            Assert.Empty(Righe("CoGeDatiAzienda", "select Nometerminale from link_programmaTerminale"))
            Assert.Equal({"1|Server Condiviso in Rete", "2|Server Locale"}, Righe("CoGeDatiTemp", "select Id, Indirizzo from IndirizziServers order by Id"))
            Assert.Single(Righe("CoGeDatiTemp", "select NomeServer from UltimoServerAperto where Id = 1"))
            Assert.Empty(d.Messaggi)
        End Using
    End Sub

    ' I-4, I-5: the server names typed (Enter) are tested and written to the settings files.
    <Fact>
    Public Sub I_nomi_dei_server_scritti_vanno_nei_file_delle_impostazioni()
        Dim files = {"IndirizzoServer", "Leggi_Server", "NomeServer", "IndirizzoServerLocal", "NomeServerLocal"}.Select(Function(n) "C:/coge/" & n & ".txt").ToList()
        Dim prima = files.Select(Function(p) If(File.Exists(p), File.ReadAllText(p), Nothing)).ToList()
        ' Index 2 is NomeServer.txt; its trimmed text is the server name typed into both boxes.
        Dim server = prima(2).Trim()
        Dim d As New Dialogo()
        Try
            ' The files are deleted only after the dialog has started, so whatever is read below
            ' was written by the Enter handlers.
            files.ForEach(AddressOf File.Delete)
            d.Scrivi("TXTServer", server)
            d.Invio("TXTServer")
            d.Scrivi("TXTServerLocale", server)
            d.Invio("TXTServerLocale")
            Dim odbc = "Driver=SQL Server;Server=" & server & ";UID=;PWD=;Trusted_Connection=yes;"
            ' Only each file's first line is compared: the connection text for the three ODBC
            ' files, the bare name for NomeServer and NomeServerLocal.
            Assert.Equal({odbc, odbc, server, odbc, server}, files.Select(Function(p) File.ReadAllLines(p)(0)))
            Assert.Empty(d.Messaggi)
        Finally
            d.Dispose()
            For i = 0 To files.Count - 1
                ' Files that existed get their old text back; files that did not exist are
                ' deleted.
                If prima(i) IsNot Nothing Then File.WriteAllText(files(i), prima(i)) Else File.Delete(files(i))
            Next
        End Try
    End Sub

    ' I-9: OK restores a backup under the new company's name and registers it in link_programma.
    <Fact>
    Public Sub OK_ripristina_il_backup_come_nuova_azienda_e_la_registra()
        Dim nome = "T" & Guid.NewGuid().ToString("N").Substring(0, 8), db = "CogeDati" & nome
        Dim origine = "CogeDatiO" & nome
        Dim bak = Azienda(origine, 2, "Roma")
        ' The program makes the new company this PC's last one: the PC's row is put back after.
        Dim pc = "Nometerminale like '" & Environment.MachineName.Split("."c)(0) & "'"
        Dim d As New Dialogo(bak)
        Dim terminali = Righe("cogedatiazienda", "select Nometerminale, ultimo from link_programmaTerminale where " & pc)
        ' This PC's rows are saved and removed, so the row the program writes can be deleted
        ' afterwards and the saved ones put back.
        Esegui("cogedatiazienda", "delete from link_programmaTerminale where " & pc)
        Try
            Installa(d, nome)

            ' The first message is answered Yes by Guida; the run then stops at "Done".
            Assert.Equal({"Installo i dati ?", "Done"}, d.Messaggi)
            Assert.Equal({"2|Roma"}, Righe(db, "select idsede, città from sede"))
            Dim server = File.ReadAllLines("C:/coge/NomeServer.txt")(0).Trim()
            Assert.Equal({nome & "|" & db & "|" & server}, Righe("cogedatiazienda", "select NomeAzienda, Stringa_connessione_sql, Nserver from link_programma where dbname = '" & db & "'"))
        Finally
            d.Dispose()
            Esegui("cogedatiazienda", "delete from link_programma where dbname = '" & db & "'", "delete from link_programmaTerminale where " & pc)
            ' Each saved row "Nometerminale|ultimo" becomes insert values: "PC1|5" turns into
            ' "PC1', 5", giving ('PC1', 5).
            terminali.ForEach(Sub(t) Esegui("cogedatiazienda", "insert into link_programmaTerminale (Nometerminale, ultimo) values ('" & t.Replace("|", "', ") & ")"))
            Elimina(db)
            Elimina(origine)
            File.Delete(bak)
        End Try
    End Sub

    ' I-9 (c): a database whose first sede is the head office (idsede 1) is not replaced.
    <Fact>
    Public Sub OK_non_sostituisce_il_db_della_sede_centrale()
        Dim nome = "T" & Guid.NewGuid().ToString("N").Substring(0, 8), db = "CogeDati" & nome
        Dim origine = "CogeDatiO" & nome
        ' bakSede makes db exist before OK, with idsede 1 as its first sede, so the program has a
        ' head-office database to refuse to replace.
        Dim bak = Azienda(origine, 2, "Roma"), bakSede = Azienda(db, 1, "Milano")
        Dim d As New Dialogo(bak)
        Try
            Installa(d, nome)

            ' After the refusal the program shows "Aborted!!!"; db keeps its Milano row and gets
            ' no link_programma row.
            Assert.Equal({"Installo i dati ?", "Non puoi sostituire il db della sede centrale!!!!!", "Aborted!!!"}, d.Messaggi)
            Assert.Equal({"1|Milano"}, Righe(db, "select idsede, città from sede"))
            Assert.Empty(Righe("cogedatiazienda", "select id from link_programma where dbname = '" & db & "'"))
        Finally
            d.Dispose()
            Elimina(db)
            Elimina(origine)
            File.Delete(bak)
            File.Delete(bakSede)
        End Try
    End Sub
End Class
