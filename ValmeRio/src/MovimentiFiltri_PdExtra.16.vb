' Builds the SQL filter clause for movement queries from the form's filter fields, and shows the
' chosen filter ids back as readable text in the form's combos. F_Filtra checks each filter in a
' fixed order and appends conditions on alias p (and CC for the record type). It hands the result
' back both as its return value and in sqlTemp. VisualizzaFiltri works the other way: it looks up
' a description for each stored id so the combos show names rather than numbers. Both methods read
' the same C_ filter fields, which are set outside them.
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ' The filters as MovimentiFiltri_Pd and EsportaInExcel build and show them; no piece of this
    ' form held them.
    Private Function F_Filtra()
        Dim StringaAgg As String = ""
        F_Filtra = ""

        ' The first active filter opens the clause with " where ", and each later one is joined
        ' with " and "; the code tells the two apart by searching the text built so far. For
        ' example, with only C_Valuta = 2 and C_Sede = 3 set, the result is " where p.idValuta = 2
        ' and p.idsede = 3", split by line breaks.
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsedecompetenza = " & C_SedeCompetenza
        End If
        If IsNothing.IsNt(C_Valuta) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idValuta = " & C_Valuta
        End If

        If IsNothing.IsNt(C_SedeAmm) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsedeamm = " & C_SedeAmm

        End If
        If IsNothing.IsNt(C_Sede) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsede = " & C_Sede

        End If

        ' The range applies only when both ends are present and numeric; if one end is missing, no
        ' range condition is added at all. BETWEEN includes both ends, so 10 and 20 keep
        ' transactions 10 through 20.
        If IsNothing.IsNt(N_Inizio) = False And IsNumeric(N_Inizio.Text) = True And IsNothing.IsNt(N_Fine) = False And IsNumeric(N_Fine.Text) = True Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & "  numerotransazione between " & N_Inizio.Text & " and " & N_Fine.Text

        End If
        
        If IsNothing.IsNt(C_Progetto) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' Check7 switches the project condition from p.idprogetto to p.idprogettorendiconto.
            If Check7.CheckState = 1 Then

                StringaAgg = StringaAgg & vbCrLf & " p.idprogettorendiconto = " & C_Progetto

            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idprogetto = " & C_Progetto

            End If

        End If
        If IsNothing.IsNt(C_gruppoMastro) = False Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " p.idgruppo = " & C_gruppoMastro

        End If

        If IsNothing.IsNt(C_Fornitore) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            ' With Check6 ticked, a row is kept if any row of the same transaction and sede in
            ' NomeContabilità has this contact. Whole transactions come back, not only the lines
            ' that carry the contact.
            If Check6.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " ( EXISTS"
                StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
                StringaAgg = StringaAgg & vbCrLf & "  WHERE"
                StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
                StringaAgg = StringaAgg & vbCrLf & " and ("
                StringaAgg = StringaAgg & vbCrLf & " B.idcontatto = " & C_Fornitore
                StringaAgg = StringaAgg & vbCrLf & "))) "
            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idcontatto = " & C_Fornitore
            End If
        End If
        If IsNothing.IsNt(C_Conto) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' This is the same transaction-wide match as the contact filter, here on the account,
            ' and Check5 turns it on.
            If Check5.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " ( EXISTS"
                StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
                StringaAgg = StringaAgg & vbCrLf & "  WHERE"
                StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
                StringaAgg = StringaAgg & vbCrLf & " and ("
                StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & C_Conto
                StringaAgg = StringaAgg & vbCrLf & "))) "
            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idconto = " & C_Conto
            End If
        End If
        If IsNothing.IsNt(C_tipo) = False Then
            ' Unlike the other blocks, this one searches a lowercased copy and appends without
            ' line breaks. Its condition uses alias CC, so the query this clause is attached to
            ' must provide that alias.
            If InStr(1, LCase(StringaAgg), "where") <> 0 Then
                StringaAgg = StringaAgg & " and "
            Else
                StringaAgg = StringaAgg & " where "

            End If
            StringaAgg = StringaAgg & " CC.IdTipoAnagrafica =  " & C_tipo

        End If
        ' Check3 takes precedence: when both Check3 and Check4 are ticked, only the checked-rows
        ' condition is added. Both 1 and -1 count as checked.
        If Check3.CheckState = 1 Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " (P.Spunta = 1 or P.Spunta = -1) "
        ElseIf Check4.CheckState = 1 Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' A null Spunta counts as unchecked.
            StringaAgg = StringaAgg & vbCrLf & " (P.Spunta = 0 or P.Spunta is null) "

        End If
        ' Check1 drops every transaction that has any row, in the same sede, on one of the
        ' accounts returned by Id_contoApertura, Id_contoChiusuraP and Id_contoChiusuraE.
        If Check1.CheckState = 1 Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " (NOT EXISTS"
            StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
            StringaAgg = StringaAgg & vbCrLf & "  WHERE"
            StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
            StringaAgg = StringaAgg & vbCrLf & " and ("
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaAgg = StringaAgg & vbCrLf & " or"
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaAgg = StringaAgg & vbCrLf & " or"
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaAgg = StringaAgg & vbCrLf & "))) "


        End If
        ' With no filter set, both the return value and sqlTemp are an empty string.
        F_Filtra = StringaAgg
        sqlTemp = StringaAgg
    End Function

    Private Sub VisualizzaFiltri()
        ' A failing lookup is skipped and the next line runs, so one bad id leaves only its own
        ' combo unchanged and the rest are still filled.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_Sede)
        DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcTipo1.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)
        ' When Badge is null, the + concatenation yields null, and coalesce falls back to the
        ' company name alone.
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        ' When a badge is set but no contact id is, the contact is shown through CaricaLikeValore
        ' on the badge column, replacing the text set just above.
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        ' sql is not declared here, so each assignment overwrites that shared variable. The radio
        ' button only decides whether the report code or the account name comes first in the text
        ' shown in DataBItem.
        If RadioButton0.Checked Then
            sql = " ContoReport + ' ' + NomeConto  as nomeconto"
        Else
            sql = " NomeConto + ' ' + ContoReport  as nomeconto"
        End If
        DataBItem.Text = CaricaValore("conti", sql, "idconto", C_Conto)
        ' In the same way, RadioButton3 puts budgetitem before Dettagli in the group text shown in
        ' DataConti.
        If RadioButton3.Checked Then
            sql = "budgetitem +'  '+ Dettagli"
        Else
            sql = "Dettagli +'  '+ budgetitem"
        End If
        DataConti.Text = CaricaValore("gruppicoge", sql, "idgruppo", C_gruppoMastro)
    End Sub
End Class
