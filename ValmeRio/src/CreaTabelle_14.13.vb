Partial Module CreaTabelle_14

    Public Sub AzzeraIISynchro()
        ' A second run fails at CREATE PROCEDURE because it already exists; errors are skipped, so
        ' the existing procedure still runs.
        On Error Resume Next

        sql = ""
        sql = sql & vbCrLf & "CREATE PROCEDURE SpegniIdInsert"
        sql = sql & vbCrLf & "AS"
        sql = sql & vbCrLf & "BEGIN"
        sql = sql & vbCrLf & "Declare @cmd NVARCHAR(MAX)"
        sql = sql & vbCrLf & "    Set @cmd = CAST((Select 'SET IDENTITY_INSERT ' + "
        sql = sql & vbCrLf & "             QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + "
        sql = sql & vbCrLf & "             QUOTENAME(t.name) + ' OFF' + CHAR(10)"
        sql = sql & vbCrLf & "             FROM sys.columns c "
        sql = sql & vbCrLf & "             JOIN sys.tables t On t.object_id = c.object_id"
        sql = sql & vbCrLf & "             WHERE c.is_identity = 1 "
        ' FOR XML PATH('') joins one SET line per identity table into a single batch.
        sql = sql & vbCrLf & "             ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))"
        sql = sql & vbCrLf & "EXEC sp_executesql @cmd"
        sql = sql & vbCrLf & "End"

        cn_Synchro.Execute(sql)

        cn_Synchro.Execute("SpegniIdInsert")
        ' A SET run inside the procedure is undone when the procedure returns, so the statements it
        ' builds are also fetched and run here, where they last for the session of cn_Synchro.
        cn_Synchro.Execute(cn_Synchro.Execute("Select CAST((Select 'SET IDENTITY_INSERT ' + QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + QUOTENAME(t.name) + ' OFF' + CHAR(10) FROM sys.columns c JOIN sys.tables t On t.object_id = c.object_id WHERE c.is_identity = 1 ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))").Fields(0).Value)

        Exit Sub

    End Sub

End Module
