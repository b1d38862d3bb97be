' Builds the lines that the pay-slip form adds to its per-workstation working table, TempLggBusta
' followed by NomePc. CaricaOneri adds a charge line tagged IdTipoR 99, and CaricaDebito adds an
' Ordine 0 debt line for the chosen contact. Both build the INSERT as text from form controls and
' shared fields such as C_Valuta, C_SedeCompetenza and C_Stato. They then fill the account or
' group through UPDATE subqueries against Conti. Only CaricaOneri finishes with BPNCalcolaPrezzo,
' so only it recalculates prices.
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private Sub CaricaOneri()
        Dim NrLinee As Integer
        ' F_NBlines returns the highest IdProg among IdTipoR 99 lines, or 0 when there are none,
        ' and it also reloads C_ContoPr. With IdProg 1 and 2 already present, the new line gets 3.
        ' It runs before On Error, but F_NBlines has its own handler.
        NrLinee = F_NBlines() + 1
        ' On failure the handler shows the message, logs the statement and resumes at the next
        ' line. So a failed INSERT still lets the group update and the recalculation run.
        On Error GoTo errori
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
        sql = sql & vbCrLf & " 0"                           'NumeroTRansazione

        ' An unchecked CheckFC makes a standard emolument line with Ordine 1. A checked CheckFC
        ' makes Ordine 9, which the account branches in AggiornaBLines never target and
        ' BPNCalcolaPrezzo gives quantity 0.
        If CheckFC.CheckState = 0 Then
            sql = sql & vbCrLf & ", 1"                      'ordine
        Else
            sql = sql & vbCrLf & ", 9"                      'ordine
        End If
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale 'IDSede
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)  'DataTransazione
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text) 'DataReport
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text) 'DataFattura
        sql = sql & vbCrLf & ", " & C_Conto 'IdConto
        sql = sql & vbCrLf & ", 0" 'IdContoCp
        ' The reporting project is stored as IdProgetto too. AggiornaBLines and
        ' BPNControllaProgetto later replace it with the project of the line's account.
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto 'IdProgetto
        sql = sql & vbCrLf & ",  " & C_Creditore 'IdContatto
        sql = sql & vbCrLf & ",  " & C_Valuta 'IdValuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto 'IdProgettoRendiconto
        sql = sql & vbCrLf & ", 0"                          'IdGruppo
        sql = sql & vbCrLf & ", " & C_SedeCompetenza 'IDSedeCompetenza
        sql = sql & vbCrLf & ", " & C_SedeAmm 'IdSedeAmm
        sql = sql & vbCrLf & ", 0" 'IdPAgamento
        If CheckFC.CheckState = 0 Then
            ' The description goes into a quoted SQL literal, so the text passes through Apostrofo
            ' first.
            sql = sql & vbCrLf & ", 'Emolumento " & Apostrofo(NomeDip) & "'"
        Else
            sql = sql & vbCrLf & ", '" & Trim(Apostrofo(Descrizione.Text)) & "'"
        End If
        sql = sql & vbCrLf & ", 0"                          'ImportoDepositi
        sql = sql & vbCrLf & ", 0"                          'ImportoPrelievi
        sql = sql & vbCrLf & ", 0"                          'EuroDepositi
        sql = sql & vbCrLf & ", 0"                          'EuroPrelievi
        sql = sql & vbCrLf & ", 0"                          'Dare
        sql = sql & vbCrLf & ", 0"                          'Avere
        sql = sql & vbCrLf & ", 0"                          'TAsso cambio
        sql = sql & vbCrLf & ", 0"                          'Spunta
        sql = sql & vbCrLf & ", 0"                          'Correzione
        sql = sql & vbCrLf & ", 0"                          'Definito
        sql = sql & vbCrLf & ", 0"                          'QuotaOng
        ' Amounts start at 0 and quantity at 1. BPNCalcolaPrezzo derives Prezzo as (deposits +
        ' withdrawals) / quantity, so this line starts at price 0.
        sql = sql & vbCrLf & ", 1" 'Quantita
        If CheckFC.CheckState = 0 Then
            ' With CheckFC checked, every such line gets IdProg 1, so F_NBlines keeps returning 1
            ' however many are added.
            sql = sql & vbCrLf & ",  " & NrLinee 'IdProg
        Else
            sql = sql & vbCrLf & ",  1" 'IdProg
        End If
        ' IdTipoR 99 marks the lines that CheckLoco_Click keeps when it deletes and rebuilds the
        ' rest.
        sql = sql & vbCrLf & ",99" 'IdTipoR
        sql = sql & vbCrLf & ", " & C_Stato 'IdStato
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = " _
        & "(Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        ' This touches every row still at group 0, not only the new one. A row whose account is
        ' not in Conti gets a NULL group.
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)
        ' Recalculates percentages and prices for the whole table, including the new line.
        BPNCalcolaPrezzo()
        Exit Sub
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub CaricaDebito()
        ' Without an employee or a contact, control jumps to uscita, nothing is inserted and
        ' C_Stato is left unchanged.
        If IsNt(BPNDipendente.Text) Then GoTo uscita
        If IsNt(C_Contatto) Then
            GoTo uscita
        ElseIf CheckLoco.Checked = True Then
        Else
            ' An unchecked CheckLoco forces country 1, matching CheckLoco_Click. When it is
            ' checked, C_Stato keeps the value set there.
            C_Stato = 1
        End If
        On Error GoTo errori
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
        ' Ordine 0 keeps this line out of the updates that target Ordine 1, 2, 8 and 10.
        sql = sql & vbCrLf & ", 0"                          ' ORDINE
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)            'DataTransazione
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)       'DataReport
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)       'DataFattura
        ' The account starts at 0 so the UPDATE below can fill it from the account of the
        ' contact's IdTipoAnagrafica.
        sql = sql & vbCrLf & ", 0"                     'Idconto
        sql = sql & vbCrLf & ", 0"                     'IdcontoCp
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto       'IdProgetto
        sql = sql & vbCrLf & ", " & C_Contatto      'Contatto
        sql = sql & vbCrLf & ",  " & C_Valuta       'IdValuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto            'IdProgettoRendiconto
        sql = sql & vbCrLf & ", 0"                          'IdGruppo
        sql = sql & vbCrLf & ", " & C_SedeCompetenza        'IDSedeCompetenza
        sql = sql & vbCrLf & ", " & C_SedeAmm        'IdSedeAmm

        sql = sql & vbCrLf & ", 0"              'Pagamento
        sql = sql & vbCrLf & ", 'Deb.Emol. " & Apostrofo(NomeDip) & "'"
        sql = sql & vbCrLf & ", 0"              'ImportoD
        sql = sql & vbCrLf & ", 0"             'ImportoP
        sql = sql & vbCrLf & ", 0"              'EuroD
        sql = sql & vbCrLf & ", 0"              'EuroP
        sql = sql & vbCrLf & ", 0"              'Dare
        sql = sql & vbCrLf & ", 0"              'Avere
        sql = sql & vbCrLf & ", 0"              'TAsso cambio
        sql = sql & vbCrLf & ", 0"              'spunta
        sql = sql & vbCrLf & ", 0"              ' correzione
        sql = sql & vbCrLf & ", 0"              ' definito
        sql = sql & vbCrLf & ", 0"              'Quota ONG
        sql = sql & vbCrLf & ", 0"              'QUantia
        sql = sql & vbCrLf & ", 0 "           'IdProg
        ' IdTipoR is 0, so CheckLoco_Click's delete removes this line and then rebuilds it by
        ' calling this method.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_Stato             'IdStato
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        '*****IDConto
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdConto = "
        sql = sql & vbCrLf & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        ' This fills every row that has a contact and no account. If the contact's type has no
        ' matching row, the subquery yields NULL and IdConto becomes NULL.
        sql = sql & vbCrLf & "WHERE IdContatto >0 AND IdConto =0"
        cn.Execute(sql)
        '****Gruppo CONTO
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = " _
        & "(Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        ' This must follow the account fill above, because the group is looked up from the account
        ' just set.
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)

        Exit Sub
' As in CaricaOneri, errors are shown and logged and execution resumes at the next statement. Exit
' Sub keeps this block from running on the normal path.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
uscita:
    End Sub

End Class
