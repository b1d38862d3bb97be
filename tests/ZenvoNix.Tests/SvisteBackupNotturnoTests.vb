' Registers two companies in cogedatiazienda.link_programma: one with a real database holding a
' conti table, and one whose dbname was never created. It then runs ZenvoNix.exe under mono and
' waits up to a minute. The process must exit with code 0, and the real company must have exactly
' one Bck<dbname>_???.bak file in C:/coge/Backup, so the missing database may neither stop the run
' nor block the other backup.
Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

''' <summary>001's nightly backup with a registered company whose database is gone.</summary>
Public Class SvisteBackupNotturnoTests
    Private Shared ReadOnly Server As String = File.ReadAllText("C:/coge/NomeServer.txt").Trim()

    Private Shared Sub Sql(db As String, testo As String, ParamArray valori() As Object)
        Using c As New SqlConnection("Server=" & Server & ";User Id=test;Password=test;Database=" & db)
            c.Open()
            Using cm As New SqlCommand(testo, c)
                For i = 0 To valori.Length - 1
                    cm.Parameters.AddWithValue("@p" & i, valori(i))
                Next
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A company whose database cannot be opened is left out; the others are still backed up
    ''' and the program still ends by itself.</summary>
    <Fact>
    Public Sub UnDatabaseMancanteNonFermaIlBackupDegliAltri()
        Sql("master", "IF NOT EXISTS (SELECT * FROM sysdatabases WHERE name = 'cogedatiazienda') CREATE DATABASE cogedatiazienda")
        Sql("cogedatiazienda", "IF OBJECT_ID('link_programma') IS NULL CREATE TABLE [link_programma] ([id] [int] IDENTITY (1, 1) NOT NULL, [NomeAzienda] [varchar] (255) NULL, [Stringa_connessione_sql] [nvarchar] (255) NULL, [Nserver] [nvarchar] (250) NULL, [dbname] [nvarchar] (50) NULL, [Npassw] [nvarchar] (50) NULL, [ultimo] bit not null default '0')")
        Dim buono = "Zn" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("master", "CREATE DATABASE [" & buono & "]")
        Sql(buono, "CREATE TABLE conti (IdConto int)")
        Sql("cogedatiazienda", "INSERT INTO link_programma (NomeAzienda, dbname) VALUES ('Ditta Buona', @p0)", buono)
        ' A fresh random name that no CREATE DATABASE ever made, so this company's backup cannot
        ' find its database.
        Sql("cogedatiazienda", "INSERT INTO link_programma (NomeAzienda, dbname) VALUES ('Ditta Chiusa', @p0)", "Zn" & Guid.NewGuid().ToString("N").Substring(0, 8))

        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(GetType(SvisteBackupNotturnoTests).Assembly.Location), "ZenvoNix.exe") & """") With {.UseShellExecute = False}
        Using p = Process.Start(info)
            ' On timeout the process is killed so the test cannot hang, and the assertion below
            ' reports it as not ending by itself.
            If Not p.WaitForExit(60000) Then p.Kill()
            Assert.True(p.HasExited AndAlso p.ExitCode = 0, "ZenvoNix did not end by itself")
        End Using
        Assert.Single(Directory.GetFiles("C:/coge/Backup", "Bck" & buono & "_???.bak"))
    End Sub
End Class
