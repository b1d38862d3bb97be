Imports System.Data.SqlClient
Imports System.IO
Imports Xunit

''' <summary>
''' 001's job as its program runs it: started from the working folder, it backs up every company
''' registered in cogedatiazienda.link_programma into C:\Coge\Backup and ends.
''' </summary>
Public Class BackupTests
    ' The stand-in the working folder's settings name, as the program reads it.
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

    ''' <summary>A company database holding one row, registered as the installer registers it.</summary>
    Private Shared Function Azienda(nome As String) As String
        Dim db = "Zn" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Sql("master", "CREATE DATABASE [" & db & "]")
        Sql(db, "CREATE TABLE conti (IdConto int, Descrizione nvarchar(50))")
        Sql(db, "INSERT INTO conti VALUES (1, 'Cassa')")
        Sql("cogedatiazienda", "INSERT INTO link_programma (NomeAzienda, dbname) VALUES (@p0, @p1)", nome, db)
        Return db
    End Function

    <Fact>
    Public Sub OgniAziendaRegistrataHaIlSuoBackup()
        Sql("master", "IF NOT EXISTS (SELECT * FROM sysdatabases WHERE name = 'cogedatiazienda') CREATE DATABASE cogedatiazienda")
        ' link_programma as 002's CreaDataBaseTemp creates it.
        Sql("cogedatiazienda", "IF OBJECT_ID('link_programma') IS NULL CREATE TABLE [link_programma] ([id] [int] IDENTITY (1, 1) NOT NULL, [NomeAzienda] [varchar] (255) NULL, [Stringa_connessione_sql] [nvarchar] (255) NULL, [Nserver] [nvarchar] (250) NULL, [dbname] [nvarchar] (50) NULL, [Npassw] [nvarchar] (50) NULL, [ultimo] bit not null default '0')")
        Dim a = Azienda("Ditta Uno"), b = Azienda("Ditta Due")

        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Path.GetDirectoryName(GetType(BackupTests).Assembly.Location), "ZenvoNix.exe") & """") With {.UseShellExecute = False}
        Using p = Process.Start(info)
            If Not p.WaitForExit(120000) Then p.Kill()
            Assert.True(p.HasExited AndAlso p.ExitCode = 0, "ZenvoNix did not end by itself")
        End Using

        ' Bck<dbname>_<day>.bak: one backup for each company, in the folder the code names.
        For Each db In {a, b}
            Dim copie = Directory.GetFiles("C:/coge/Backup", "Bck" & db & "_???.bak")
            Assert.Single(copie)
            Assert.True(New FileInfo(copie(0)).Length > 0)
        Next
    End Sub
End Class
