' Fills the filter combo boxes of the export form and keeps their shown text in step with the
' chosen ids. CaricaPConti, CaricaIdFornitori and CaricaBItem each build a query in the shared sql
' variable and pass it to CaricaCB1 with the display and value column names. VisualizzaFiltri then
' rewrites each box's text from the ids in C_Sede, C_Valuta, C_Progetto, C_tipo, C_Fornitore,
' C_Conto and the other filter variables through CaricaValore. Because sql is shared, each builder
' has to finish its load before another one starts.
Partial Friend Class EsportaInExcel
    Private Sub VisualizzaFiltri()
        ' Each lookup that fails is skipped, so one missing row does not stop the boxes after it
        ' from being refreshed.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_Sede)
        DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcTipo1.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        ' The account label uses the same order as the list CaricaBItem builds for Option11,
        ' report code first, and otherwise name first, so the shown text matches an item in
        ' DataBItem.
        If Option11.Checked Then
            sql = " ContoReport + ' ' + NomeConto  as nomeconto"
        Else
            sql = " NomeConto + ' ' + ContoReport  as nomeconto"
        End If
        DataBItem.Text = CaricaValore("conti", sql, "idconto", C_Conto)
    End Sub
    Private Sub CaricaPConti()


        ' Option13 puts budgetitem first in the label and the sort order. Otherwise Dettagli
        ' comes first. Groups with number1 = 0 are never listed.
        If Option13.Checked = True Then

            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0  order by budgetitem +'  '+ Dettagli "


        Else

            sql = "Select idgruppo, Dettagli +'  '+ budgetitem as nomeconto from gruppicoge where not number1 =0  order by Dettagli +'  '+ budgetitem "

        End If

        ' The list shows nomeconto and keeps idgruppo as each item's value.
        CaricaCB1(DataConti, sql, "NomeConto", "IDGruppo")
    End Sub

    Private Sub CaricaIdFornitori()
        sql = "SELECT  "
        sql = sql & vbCrLf & " C.IdContatto, "
        ' When Badge is null the joined text is null too, so the company name alone is used; a
        ' name N with badge B7 shows as N B7.
        sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
        sql = sql & vbCrLf & " From contatti C "
        ' Contacts are limited to the chosen record type only when C_tipo holds a value.
        If IsNt(C_tipo) = False Then
            sql = sql & vbCrLf & " where IdTipoAnagrafica =  " & C_tipo
        End If

        sql = sql & vbCrLf & " ORDER BY NomeSocietà "
        CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")


        ' Puts the chosen supplier's text back after the list has been reloaded.
        DataContatti.Text = CaricaValore("contatti", "coalesce(nomesocietà +' '+Badge, nomesocietà)", "idcontatto", C_Fornitore)


    End Sub
    Private Sub CaricaBItem()
        ' A missing project becomes 0 so that it can be written into the query text.
        If IsNt(C_Progetto) = True Then
            C_Progetto = 0

        End If
        ' Option10 and the last branch list the accounts of project 10000001 plus those of the
        ' chosen project. Option11 and Option12 list one project only, the chosen one or 10000001
        ' when none is chosen. Option11 puts the report code first in label and sort order, the
        ' others put the name first.
        If Option10.Checked Then


            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "

            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "


            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If

            sql = sql & vbCrLf & " )"
            ' Accounts whose report code ends in .0 are left out, so 4.0 is dropped while 4.1
            ' stays.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option11.Checked Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql = sql & vbCrLf & " 10000001"

            Else
                ' The project id follows idprogetto = on the same line, giving idprogetto = 25 for
                ' project 25.
                sql = sql & C_Progetto
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option12.Checked Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Or C_Progetto = 10000001 Then
                sql = sql & vbCrLf & " 10000001"

            Else
                sql = sql & C_Progetto
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "

            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & "  ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "

            If IsNt(C_Progetto) = False Or C_Progetto = 10000001 Then

                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If


        CaricaCB1(DataBItem, sql, "NomeConto", "Idconto")
        ' Runs after the load so the box shows the text for the current C_Conto.
        VisualizzaFiltri()

    End Sub
End Class
