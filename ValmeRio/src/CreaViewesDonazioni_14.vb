' Drops eight analysis views, ignoring any failure, then rebuilds only AnalisiAnagrafiche on the
' shared connection. Errors are ignored while dropping, but an error while creating the view is
' raised back to the caller.
Imports ValmeRio.VariabiliComuni


Module CreaViewesDonazioni_14


    Dim Ssql As String
    Public Sub CreaVisteDonazioniESad()
        ' Each DROP that fails, such as for a view that does not exist yet, is skipped, so the
        ' routine also works on a new database.
        On Error Resume Next

        cn.Execute("DROP view AnalisiAnagrafiche")
        cn.Execute("DROP view AnalisiDonatori")
        cn.Execute("DROP view AnalisiDonazioniCubo")
        cn.Execute("DROP view AnalisiIncassiDonazione")
        cn.Execute("DROP view AnalisiCubo")
        cn.Execute("DROP view AnalisiIncassiLiberi")
        cn.Execute("DROP view AnalisiSADRicevuti")
        cn.Execute("DROP view AnalisiDonazioniAperte")

        'ANALISI ANAGRAFICHE
        On Error GoTo AnalisiAnagrafiche
        ' INNER JOINs leave out contacts with no matching stato or tipoanagrafica. The LEFT OUTER
        ' JOIN keeps contacts with no contattidaelenco rows, whose Ce columns are then null. A
        ' contact with two such rows appears twice.
        sql = "create view [AnalisiAnagrafiche] as ( "
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " C.IdContatto "
        sql &= vbCrLf & ", Ce.IDFunzione "
        sql &= vbCrLf & ", tipoanagrafica.TipoAnagrafe "
        sql &= vbCrLf & ", C.NomeSocietà "
        sql &= vbCrLf & ", C.Indirizzo"
        sql &= vbCrLf & ", C.Città "
        sql &= vbCrLf & ", C.CAP "
        sql &= vbCrLf & ", C.StatoOProvincia as Prov "
        sql &= vbCrLf & ", Stc.DescStato "
        sql &= vbCrLf & ", C.Natoa "
        sql &= vbCrLf & ", C.ProvinciaNascita "
        sql &= vbCrLf & ", C.Il "
        sql &= vbCrLf & ", C.Sesso "
        ' With default SQL Server settings, a null Cognome or Nome makes Riferimento null.
        sql &= vbCrLf & ", (Ce.Cognome + N' ' + Ce.Nome) AS Riferimento "
        sql &= vbCrLf & ", Ce.Funzione "
        sql &= vbCrLf & ", C.IndirizzoPostaElettronica AS EMail "
        sql &= vbCrLf & ", C.Note "
        sql &= vbCrLf & "  FROM  Contatti AS C "
        sql &= vbCrLf & "              INNER JOIN stati AS Stc ON C.IdStato = Stc.IdStato "
        sql &= vbCrLf & "              INNER JOIN tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
        sql &= vbCrLf & "              LEFT OUTER JOIN contattidaelenco AS Ce ON C.IdContatto = Ce.IDContatto "
        sql &= vbCrLf & ")"
        cn.Execute(sql)
        ' Exit Sub stops a successful run from falling into the error handler below.
        Exit Sub
AnalisiAnagrafiche:
        ' A failed create is passed back to the caller as an error.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

End Module
