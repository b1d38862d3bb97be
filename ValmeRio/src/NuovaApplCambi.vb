' Builds and runs a SQL Server statement that creates the cambiAvgIE table, which holds rates
' keyed by currency, date range, project and site.
Imports ADODB
Partial Module NuovaApplCambi
    Public UsaSedeI As Boolean
    Public Sub CreaCambiIEMedi()
        ' Any error, such as the table already existing, is silently skipped.
        On Error Resume Next
        sql = "CREATE TABLE  cambiAvgIE("

        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "

        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,Inizio datetime NULL"
        sql = sql & vbCrLf & " ,Fine datetime NULL"
        sql = sql & vbCrLf & " ,Tasso float   NULL"
        sql = sql & vbCrLf & " ,IdProgetto int NULL"
        sql = sql & vbCrLf & " ,IdSede int NULL"
        sql = sql & vbCrLf & " ,TassoCalcolato float   NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
    End Sub
End Module
