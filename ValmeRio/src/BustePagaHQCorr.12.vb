' Writes a debit line for an employee pay slip into a scratch table whose name is built from
' NomePc, so each machine fills its own copy. CaricaDebito inserts the row with placeholder zeros,
' then two UPDATE statements derive the account from the contact's registry type and the group
' from that account. All three statements share the module-level sql string and connection cn.
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form


    Private Sub CaricaDebito()
        ' Both an employee number and a contact are required, otherwise nothing is written.
        If IsNothing.IsNt(BPNDipendente.Text) Then Exit Sub
        If IsNothing.IsNt(C_Contatto) Then Exit Sub
        ' From here a failing statement goes to the handler, which logs it and resumes with the
        ' next statement, so the later updates still run.
        On Error GoTo errorpagaDip
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql + vbCrLf + " NumeroTransazione"
        sql = sql + vbCrLf + ", Ordine"
        sql = sql + vbCrLf + ", IdSede"
        sql = sql + vbCrLf + ", DataTransazione"
        sql = sql + vbCrLf + ", DataReport"
        sql = sql + vbCrLf + ", DataFattura"
        sql = sql + vbCrLf + ", IDConto"
        sql = sql + vbCrLf + ", IDContoCp"
        sql = sql + vbCrLf + ", IdProgetto"
        sql = sql + vbCrLf + ", IDContatto"
        sql = sql + vbCrLf + ", IdValuta"
        sql = sql + vbCrLf + ", IdProgettoRendiconto"
        sql = sql + vbCrLf + ", idGruppo"
        sql = sql + vbCrLf + ", IdSedeCompetenza"
        sql = sql + vbCrLf + ", idSedeAmm"
        sql = sql + vbCrLf + ", idPagamento"
        sql = sql + vbCrLf + ", Description"
        sql = sql + vbCrLf + ", ImportoDepositi"
        sql = sql + vbCrLf + ", ImportoPrelievi"
        sql = sql + vbCrLf + ", EuroDepositi"
        sql = sql + vbCrLf + ", EuroPrelievi"
        sql = sql + vbCrLf + ", Dare"
        sql = sql + vbCrLf + ", Avere"
        sql = sql + vbCrLf + ", TassoCambio"
        sql = sql + vbCrLf + ", Spunta"
        sql = sql + vbCrLf + ", Correzione"
        sql = sql + vbCrLf + ", Definito"
        sql = sql + vbCrLf + ", QuotaOng"
        sql = sql + vbCrLf + ", Quantita"
        sql = sql + vbCrLf + ", IdProg "
        sql = sql + vbCrLf + ", IdTipoR"
        sql = sql + vbCrLf + ", IdStato"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + "VALUES( "
        ' Values follow the column list one-for-one, so adding a column means adding a value at
        ' the same position.
        sql = sql & vbCrLf & " " & N_transizione
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        ' DataTransazione takes BPNData, while DataReport and DataFattura both take the slip date.
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        ' IDConto and IDContoCp start at 0; IDConto is filled by the first UPDATE below.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' IdProgetto and IdProgettoRendiconto both receive C_ProgettoRendiconto.
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", " & C_Contatto
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ", " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        ' Single quotes in the name are doubled so they stay inside the SQL string literal.
        sql = sql & vbCrLf & ", 'Deb.Emol. " & Replace(NomeDip, "'", "''") & "'"
        ' All fourteen columns from ImportoDepositi through IdTipoR get 0, and IdStato, the last
        ' column, gets 1.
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
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql + vbCrLf + ")"
        cn.Execute(sql)
        ' Touches every row with a contact, not just the new one, taking IDConto from the
        ' contact's registry type.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdConto = "
        sql = sql & vbCrLf & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        sql = sql & vbCrLf & "WHERE IdContatto >0"
        cn.Execute(sql)

        ' Must run after the account update, because it looks up IdGruppoCoge by the account just
        ' set.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)
        Exit Sub
errorpagaDip:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
