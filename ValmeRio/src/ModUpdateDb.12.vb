' Keeps a database's schema and data current by running fixed SQL statements through the shared
' connection cn. Most routines build each statement in the shared variable sql before running it.
' Two routines clear incomplete or rate-1 exchange rows and then reclassify projects by setting
' IdWhat, and their error handler writes out the current sql text and resumes at the next
' statement. The other routines add columns or a table and ignore any error, so running them again
' leaves existing objects as they are.
Imports System.Data.OleDb
Imports adodb
Imports Microsoft.Win32
Partial Module ModUpdateDb
   
    Private Sub AggIntersoidWhat()
        On Error GoTo Errore
        ' Clears rows with a zero report currency or project before the EXISTS checks below, so
        ' those rows cannot match a project.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from Cambifissi where IdProgetto =0")

        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002 and NOT Year(Inizio) = 2024")

        cn.Execute("Delete from Cambi where IdProgetto =0")

        cn.Execute("DELETE FROM Cambi where  tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM Cambi where  tasso = 1 and idValuta = 1002 ")


        ' The order of these updates matters: projects with a report currency above 1001 and a
        ' matching CambiFissi row get 7 first. The last update skips rows already set to 7, so
        ' that value is kept.
        cn.Execute("UPDATE PROGETTI Set IdWhat = 7 where IdValutaReport > 1001 AND EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
        cn.Execute("UPDATE PROGETTI Set IdWhat = 5 where IdValutaReport > 1001 AND NOT EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")

        cn.Execute("UPDATE PROGETTI Set IdWhat = 1 where IdValutaReport = 1001 AND EXISTS (SELECT IdProgetto From Cambi CF where idProgetto=Progetti.id) and not IdWhat = 7 and not IdWhat = 1")

        ' Sets both flags on every project, and the next line then overrides IdWhat for one
        ' project id after the classification.
        cn.Execute("UPDATE PROGETTI Set UseDReport = 1, UseDDoc = 1")

        cn.Execute("UPDATE PROGETTI Set IdWhat = 1, UseDDoc=1 where Id = 10000001 ")

        cn.Execute("UPDATE CambiWhat SET IT ='Tasso UN', EN = 'UN Rate', ES= 'Tasa Cambio UN', PO= 'Taxa de câmbio UN', FR='Taux de change UN' WHERE ID =5")
        Exit Sub

Errore:
        ' The statements above pass literals and never assign sql, so this logs whatever sql last
        ' held; Resume Next then continues with the following statement.
        ModuliUniversali.SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub AggiornaQuale1()
        On Error GoTo Errore
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from Cambifissi where IdProgetto =0")

        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002 and NOT Year(Inizio) = 2024")

        cn.Execute("Delete from Cambi where IdProgetto =0")

        cn.Execute("DELETE FROM Cambi where  tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM Cambi where  tasso = 1 and idValuta = 1002 ")


        cn.Execute("UPDATE PROGETTI Set IdWhat = 7 where IdValutaReport > 1001 AND EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
        ' Unlike AggIntersoidWhat, this sets 7 for any project with a CambiFissi row on its own
        ' report currency, whatever that currency is. The next line then gives 5 to projects above
        ' 1001 that have no such row.
        cn.Execute("UPDATE PROGETTI Set IdWhat = 7 where  EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
        cn.Execute("UPDATE PROGETTI Set IdWhat = 5 where IdValutaReport > 1001 AND NOT EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")

        cn.Execute("UPDATE PROGETTI Set IdWhat = 1 where IdValutaReport = 1001 AND EXISTS (SELECT IdProgetto From Cambi CF where idProgetto=Progetti.id) and not IdWhat = 7 and not IdWhat = 1")

        cn.Execute("UPDATE PROGETTI Set UseDReport = 1, UseDDoc = 1")

        cn.Execute("UPDATE PROGETTI Set IdWhat = 1, UseDDoc=1 where Id = 10000001 ")


        cn.Execute("UPDATE CambiWhat SET IT ='Tasso UN', EN = 'UN Rate', ES= 'Tasa Cambio UN', PO= 'Taxa de câmbio UN', FR='Taux de change UN' WHERE ID =5")
        Exit Sub

Errore:
        ModuliUniversali.SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub AggiornaPdExtra1()
        ' A column that already exists makes its ALTER fail, and Resume Next skips to the next
        ' statement, so this can run more than once.
        On Error Resume Next


        sql = "Alter table partitadoppiaExtra add  NrPr nvarchar(20) NULL"
        cn.Execute(sql)

        ' The default lets a NOT NULL bit column be added to a table that already has rows.
        sql = " ALTER TABLE partitadoppiaExtra ADD UseDReport Bit Not NULL Default 1"
        cn.Execute(sql)

        sql = " ALTER TABLE partitadoppiaExtra ADD UseDDoc Bit Not NULL Default 1"
        cn.Execute(sql)

        sql = " ALTER TABLE partitadoppia ADD UseDReport Bit Not NULL Default 1"
        cn.Execute(sql)

        sql = " ALTER TABLE partitadoppia ADD UseDDoc Bit Not NULL Default 1"
        cn.Execute(sql)


    End Sub
    Private Sub AggiornaTabellaContiSpesoSede()
        On Error Resume Next

        sql = "Alter table TabellaContiSpesoSede ADD Sel   Bit Not NULL Default 1"
        cn.Execute(sql)

        ' Sets every existing row to 1 each time this runs, not only rows added after the column
        ' was created.
        sql = "UPDATE TabellaContiSpesoSede SET Sel = 1"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Creates BilancioDataInChiusura, the closing date F_DataChiusuraEsercizio reads, and adds the
    ''' A_DataBilancio permission, as 002's start does.
    ''' </summary>
    Private Sub CreaTabDataChiusuraBilancio()
        ' If the table already exists, CREATE fails and execution still goes on to add the
        ' permission column.
        On Error Resume Next
        sql = " CREATE TABLE  BilancioDataInChiusura ("
        ' Id defaults to 1 when an insert omits it.
        sql = sql & vbCrLf & " Id Int NOT NULL Default 1"
        sql = sql & vbCrLf & " , DataFine smalldatetime NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        sql = " ALTER TABLE AbilitazioneAccessi ADD A_DataBilancio Bit Not Null Default (0)"
        cn.Execute(sql)
    End Sub

End Module
