' Builds accounting rows for a payslip in a temporary table named TempLggBusta plus NomePc: one
' routine adds the charge row and the other adds the matching debt row toward a contact. Both
' write the same 32 columns, taking values from controls on the I_PD form and from shared module
' variables such as PD_ProgR, PD_Val, PD_SedeCom and PD_SedeAmm. After each INSERT, UPDATE
' statements on cn fill lookup columns left at 0. On any error, both routines show the message,
' save the failing SQL through SalvaInTxtComando and resume at the next statement.
Imports ADODB

Partial Module I_PD_Contab


    Public Sub BP24BCaricaOneri()
        ' NRec is the value of F_BP24NBlines plus one; if it returns 3, the new row gets IdProg 4
        ' when BP24CheckFC is unchecked.
        Dim NRec As Integer
        NRec = F_BP24NBlines()
        NRec = NRec + 1
        ' The handler is set after F_BP24NBlines runs, so an error in that call is not caught
        ' here.
        On Error GoTo Errore
        ' The table name ends with NomePc, so each machine name gets its own table.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg "
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "VALUES ( "
        sql = sql & vbCrLf & " 0"
        ' Ordine is 1 when BP24CheckFC is unchecked and 9 when it is checked; the same box also
        ' chooses the description and IdProg below.
        If I_PD.BP24CheckFC.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & ", 1"
        Else
            sql = sql & vbCrLf & ", 9"
        End If
        sql = sql & vbCrLf & ", " & Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbCrLf & ", " & PD_Conto
        sql = sql & vbCrLf & ", 0"
        ' IdProgetto and IdProgettoRendiconto both take PD_ProgR, and IDContatto takes
        ' BP24_Creditore.
        sql = sql & vbCrLf & ", " & PD_ProgR
        sql = sql & vbCrLf & ",  " & BP24_Creditore
        sql = sql & vbCrLf & ",  " & PD_Val
        sql = sql & vbCrLf & ", " & PD_ProgR
        ' idGruppo starts at 0 so the UPDATE after the insert can fill it from the account.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & PD_SedeCom
        sql = sql & vbCrLf & ", " & PD_SedeAmm
        sql = sql & vbCrLf & ", 0"
        If I_PD.BP24CheckFC.CheckState = CheckState.Unchecked Then
            ' Apostrophes in the employee name are doubled to keep the SQL string literal intact;
            ' the checked branch trims the typed description after passing it through Apostrofo.
            sql = sql & vbCrLf & ", 'Emolumento " & Replace(BP24NomeDip, "'", "''") & "'"
        Else
            sql = sql & vbCrLf & ", '" & Trim(Apostrofo(I_PD.BP24Descrizione.Text)) & "'"
        End If
        ' These eleven zeros cover ImportoDepositi through QuotaOng, so the row is inserted with
        ' all amounts at 0.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        If I_PD.BP24CheckFC.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & ",  " & NRec
        Else
            sql = sql & vbCrLf & ",  1"
        End If
        ' IdTipoR is 99 on this row, while the debt row below uses 0.
        sql = sql & vbCrLf & ",99"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)
        ' The UPDATE copies IdGruppoCoge from the row's account in Conti, but only where IdGruppo
        ' is still 0, and it applies to every such row in the table, not just the new one.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)

        ' BP24CalcolaPrezzo is called only after the insert and the group update.
        BP24CalcolaPrezzo()
        Exit Sub
' Resume Next continues after the failing statement, so a failed INSERT is still followed by the
' UPDATE and BP24CalcolaPrezzo.
Errore:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds the debt row for the employee, but returns without writing anything when IsNt holds for
    ''' the employee text or for PD_Contatto.
    ''' </summary>
    Public Sub BP24BCaricaDebito()
        If IsNt(I_PD.BP24Dipendente.Text) Then
            Exit Sub
        End If
        If IsNt(PD_Contatto) Then
            Exit Sub
        End If
        On Error GoTo Errore
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg "
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "VALUES( "
        sql = sql & vbCrLf & " 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(I_PD.BP24DataBusta.Text)
        ' IDConto is inserted as 0 so the UPDATE below can take the account from the contact's
        ' anagraphic type.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & PD_ProgR
        sql = sql & vbCrLf & ", " & PD_Contatto
        sql = sql & vbCrLf & ",  " & PD_Val
        sql = sql & vbCrLf & ", " & PD_ProgR
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & PD_SedeCom
        sql = sql & vbCrLf & ", " & PD_SedeAmm
        sql = sql & vbCrLf & ", 0"
        ' The description is "Deb.Emol. " followed by the employee name with its apostrophes
        ' doubled.
        sql = sql & vbCrLf & ", " & "'Deb.Emol. " & Replace(BP24NomeDip, "'", "''") & "'"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' Quantita, IdProg and IdTipoR are all 0 here, unlike the charge row, which uses 1, NRec
        ' or 1, and 99.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)
        ' The account is filled in before IdGruppo because the group lookup reads idconto; in the
        ' opposite order, this row would look up account 0.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdConto = "
        sql = sql & vbCrLf & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        ' This applies only to rows with a contact whose account is still 0, so a cost line keeps
        ' its chosen account.
        sql = sql & vbCrLf & "WHERE IdContatto >0 AND IdConto =0"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)

        Exit Sub
' On error, the failing SQL is saved and execution resumes at the next statement, so the later
' UPDATEs still run.
Errore:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
