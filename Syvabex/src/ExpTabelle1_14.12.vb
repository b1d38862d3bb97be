' Copies every contatorepd row from the database named by ApriDbSede.Nome_Db into contatorepd of
' the database Nome_Database, as one INSERT...SELECT run by CreaEseguiSpExport; ApriDbSede.Nome_Db
' must be set first.
Partial Module ExpTabelle1_14
    Public Sub Export_contatorepd(ByRef Nome_Database As String)
        On Error GoTo errexp


        Err.Clear()

        Ssql = ""
        ' Doubling "]" keeps a name such as a]b inside its brackets as [a]]b].
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[contatorepd] ("
        Ssql = Ssql & vbCrLf & "Contatore"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdDataInvio"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdDataRiepilogativo"
        Ssql = Ssql & vbCrLf & " ,Liquidazione"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaLgg"
        Ssql = Ssql & vbCrLf & " ,UltimaDataLgg"
        Ssql = Ssql & vbCrLf & " ,UltimoProgrLgg"
        Ssql = Ssql & vbCrLf & " ,TotaleDare"
        Ssql = Ssql & vbCrLf & " ,TotaleAvere"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        ' The SELECT list matches the INSERT list by position; Contatore, ComodoAutoNumberSede,
        ' idSedeLocale, UltimaPaginaLgg, UltimoProgrLgg, TotaleDare and TotaleAvere get literal 0
        ' instead of source values.
        Ssql = Ssql & vbCrLf & "0"
        Ssql = Ssql & vbCrLf & " ,IdDate"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdDataInvio"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,IdDataRiepilogativo"
        Ssql = Ssql & vbCrLf & " ,Liquidazione"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,UltimaDataLgg"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " from [" & Replace(ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[contatorepd]"
        Call CreaEseguiSpExport(Ssql)
        Exit Sub
errexp:
        MsgBox(Err.Description)
        ' After the message, execution continues at the statement following the failing one, so a
        ' failed export still reaches Exit Sub.
        Resume Next

    End Sub

End Module
