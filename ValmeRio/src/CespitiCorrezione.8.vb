' Fills and drives the account, currency and purchase-procedure combo boxes of this form. Each
' loader builds a query in the shared sql field, passes it to CaricaCB to fill a combo, then sets
' the combo text from a CaricaValore lookup keyed by one of the C_ fields. CaricaDcBItem ends by
' calling CaricaDcBItemAmm, so one call refreshes the main account list and both Amm lists. Event
' handlers copy a committed selection into the matching C_ field, redisplay it from the database
' and move focus to the next input. Enter handlers reload the stored value's text and select it
' for overtyping, and the Option radio buttons decide whether list text reads name first or code
' first.
Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form


    '###############################################################
    '#                                                             #
    '#          gestione della Combo del C_Conto di Ripresa amm.Acc#
    '#                                                             #
    '###############################################################

    Private Sub CaricaDcBItemAmm()
        ' conto di riferimento immobilizzazione
        ' =====================================
        If IsNothing.IsNt(C_ContoFondoAmm) Then C_ContoFondoAmm = 0
        ' Null ids are replaced with 0 so the CaricaValore calls at the end always receive a
        ' number.
        If IsNothing.IsNt(C_ContoQuotaAmm) Then C_ContoQuotaAmm = 0



        ' In the Option13, Option15 and Option14 branches the WHERE clause is (project
        ' C_ProgettoAmm rows passing the three filters) OR (idconto = Id_ContoRecupero()), so the
        ' recovery account is listed even when it belongs to another project or is excluded by the
        ' filters. The LIKE '%.0' test drops codes ending in ".0": for example, "4.0" is dropped
        ' and "4.1" is kept.
        If Option13.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoAmm & ") "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & "                   where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & "                       where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or ("
            sql = sql & vbCrLf & " idconto =  " & Id_ContoRecupero()
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option15.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            sql = sql & C_ProgettoAmm
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or ("
            sql = sql & vbCrLf & " idconto =  " & Id_ContoRecupero()
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option14.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            sql = sql & C_ProgettoAmm
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or ("
            sql = sql & vbCrLf & " idconto =  " & Id_ContoRecupero()
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' Without an option chosen, the list accepts accounts of project 10000001 and, when
            ' C_ProgettoAmm is set, of that project as well. Both groups apply the tipoanagrafica
            ' and ".0" filters, and the recovery account is still added by the final OR.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where (("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNothing.IsNt(C_ProgettoAmm) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoAmm & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            ' The project groups are bracketed together, so this exclusion applies to both the
            ' 10000001 group and the C_ProgettoAmm group. The
            ' Id_ContoRecupero account after the OR is never filtered.
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " or ("
            sql = sql & vbCrLf & " idconto =  " & Id_ContoRecupero()
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If


        ' Both combos get the same query, so the Fondo and Quota lists always offer identical
        ' entries, with NomeConto passed as the text column and idconto as the value column.
        CaricaCB(DcBItemFondo1, sql, "NomeConto", "idconto")
        CaricaCB(DcBItemQuota1, sql, "NomeConto", "idconto")


        'seleziono l'elemento

        On Error Resume Next
        ' Any error raised while setting the two texts below is skipped and the next statement
        ' runs. A failed lookup therefore leaves that combo's text unchanged and does not stop the
        ' load.
        On Error Resume Next
        ' The lookup builds the text in the same order the list shows: ContoReport first under
        ' Option15, NomeConto first otherwise.
        DcBItemFondo1.Text = CaricaValore("conti", If(Option15.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoFondoAmm)
        DcBItemQuota1.Text = CaricaValore("conti", If(Option15.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoQuotaAmm)





    End Sub
    
    ''' <summary>
    ''' Fills the main account combo DCBItem for project C_Progetto, then reloads the Amm combos and
    ''' sets the texts of the three account combos from the stored ids.
    ''' </summary>
    Private Sub CaricaDcBItem()
        ' conto di riferimento immobilizzazione
        ' =====================================
        If IsNothing.IsNt(C_Conto) Then C_Conto = 0
        ' The zero defaults give the lookups at the end a number even when nothing has been chosen
        ' yet.
        If IsNothing.IsNt(C_ContoFondo) Then C_ContoFondo = 0
        If IsNothing.IsNt(C_ContoQuota) Then C_ContoQuota = 0

        ' Only Option10 changes the query, putting the code first and sorting by it; Option12,
        ' Option11 and the default branch build the same SQL. None of these branches adds the
        ' recovery account, unlike CaricaDcBItemAmm.
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            ' When C_Progetto is unset, the list falls back to project 10000001, so the query is
            ' never left without a project.
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            Else
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            Else
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            Else
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            Else
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If


        ' DCBItem must be filled before the CaricaDcBItemAmm call below, because that call
        ' overwrites the shared sql field with its own query.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        'seleziono l'elemento

        On Error Resume Next

        ' Any error raised inside CaricaDcBItemAmm before its own handler is set lands on the
        ' handler above, which skips the rest of that call and continues with the next line here.
        CaricaDcBItemAmm()

        ' As in CaricaDcBItemAmm, the looked-up text follows the list's order: ContoReport first
        ' under Option10.
        DCBItem.Text = CaricaValore("conti", If(Option10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_Conto)
        ' Fondo0 and Quota0 always show name first, whichever option button is checked.
        DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
        DcBItemQuota0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)

    End Sub


    '###############################################################
    '#                                                             #
    '#          gestione della Combo della Valuta                  #
    '#                                                             #
    '###############################################################

    Private Sub CaricaDcValute()

        'carico i valori nella combo
        ' conto di riferimento
        ' =====================================

        If IsNothing.IsNt(C_Valuta) Then C_Valuta = 1001

        ' The list is sorted by description and uses ID as its value; C_Valuta was given 1001
        ' above when it was unset, so the lookup below always has an id.
        sql = "select ID, descrizione from Valute order by descrizione"
        CaricaCB(DCValute, sql, "Descrizione", "ID")

        'seleziono l'elemento

        On Error Resume Next
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)


    End Sub

    ' ################################################################################
    ' #         gestione della DcProcAcq CespitiProceduraAcquisti                    #
    ' ################################################################################
    Private Sub CaricaDcProcAcq()

        ' carico procedura di acquisto
        ' da Informare
        ' ======================================
        If IsNothing.IsNt(C_Procedura) Then C_Procedura = 0

        ' The list holds every purchase procedure, with no filter, sorted by description.
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiProceduraAcquisti "
        sql = sql & vbCrLf & " ORDER BY Descrizione"

        CaricaCB(DcProcAcq, sql, "Descrizione", "ID")
        'seleziono l'elemento

        On Error Resume Next
        ' When C_Procedura counts as unset, the combo shows a fixed message in place of a
        ' procedure name.
        If Not IsNothing.IsNt(C_Procedura) Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If


    End Sub

    Private Sub DcBItemFondo0_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBItemFondo0.SelectionChangeCommitted

        ' A commit that leaves no value selected is ignored, so C_ContoFondo keeps its previous
        ' account.
        If DcBItemFondo0.SelectedValue Is Nothing Then Exit Sub

        ' The id is stored first. The text is set from the list item and is then replaced by the
        ' database lookup, so the shown text is always in name-then-code form.
        C_ContoFondo = DcBItemFondo0.SelectedValue
        DcBItemFondo0.Text = DcBItemFondo0.GetItemText(DcBItemFondo0.SelectedItem)

        If Not IsNothing.IsNt(C_ContoFondo) Then

            DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
            ' Focus moves on to Quota0 only when the stored id counts as set.
            DcBItemQuota0.Focus()

        End If

    End Sub

    ''' <summary>
    ''' On entry the text is rebuilt from C_ContoFondo, which discards any partly typed text left
    ''' from earlier.
    ''' </summary>
    Private Sub DcBItemFondo0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItemFondo0.Enter

        If IsNothing.IsNt(C_Conto) Then C_Conto = 0

        ' carico problema
        ' =================================================
        DcBItemFondo0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)

        ' seleziono il testo
        With DcBItemFondo0
            ' Selecting the whole text means the first key typed replaces it.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DcBItemFondo0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemFondo0.KeyPress

        ' Enter (code 13) moves on to Quota0 only when an account is held; otherwise focus stays
        ' here.
        If Asc(e.KeyChar) = 13 Then ' premuto Invio
            If Not IsNothing.IsNt(C_ContoFondo) Then
                DcBItemQuota0.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Works like the Fondo0 handler but stores into C_ContoFondoAmm and moves focus to Quota1.
    ''' </summary>
    Private Sub DcBItemFondo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBItemFondo1.SelectionChangeCommitted

        If DcBItemFondo1.SelectedValue Is Nothing Then Exit Sub

        ' The id stored here is the one CaricaDcBItemAmm later looks up to set this combo's text.
        C_ContoFondoAmm = DcBItemFondo1.SelectedValue
        DcBItemFondo1.Text = DcBItemFondo1.GetItemText(DcBItemFondo1.SelectedItem)

        If Not IsNothing.IsNt(C_ContoFondoAmm) Then

            DcBItemFondo1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondoAmm)
            DcBItemQuota1.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Reloads the text for C_ContoFondoAmm, then selects all of it so new typing overwrites it.
    ''' </summary>
    Private Sub DcBItemFondo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItemFondo1.Enter

        If IsNothing.IsNt(C_Conto) Then C_Conto = 0

        ' carico problema
        ' =================================================
        DcBItemFondo1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondoAmm)

        ' seleziono il testo
        With DcBItemFondo1
            ' This gives the same whole-text selection as the Select(0, length) call used for
            ' Fondo0.
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    ''' <summary>
    ''' Enter moves on to Quota1 only when C_ContoFondoAmm counts as set.
    ''' </summary>
    Private Sub DcBItemFondo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItemFondo1.KeyPress

        If Asc(e.KeyChar) = 13 Then ' premuto Invio
            If Not IsNothing.IsNt(C_ContoFondoAmm) Then
                DcBItemQuota1.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The handler only returns when nothing is selected; it stores nothing, so C_Procedura is not
    ''' changed by a selection here.
    ''' </summary>
    Private Sub DcProcAcq_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProcAcq.SelectionChangeCommitted

        If DcProcAcq.SelectedValue Is Nothing Then Exit Sub

    End Sub

    ''' <summary>
    ''' Stores the committed currency id, redisplays its description from Valute and moves on to
    ''' Prezzo.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.SelectionChangeCommitted

        If DCValute.SelectedValue Is Nothing Then Exit Sub

        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        If Not IsNothing.IsNt(C_Valuta) Then

            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Prezzo.Focus()

        End If

    End Sub

    ''' <summary>
    ''' An unset currency falls back to 1001 before its description is loaded, so the lookup always
    ''' gets an id.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter

        If IsNothing.IsNt(C_Valuta) Then C_Valuta = 1001

        ' carico problema
        ' =================================================
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ' seleziono il testo
        With DCValute
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    ''' <summary>
    ''' Enter redisplays the stored currency and moves on to Prezzo; typed text is not read, so
    ''' C_Valuta changes only through a committed selection.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then ' premuto Invio
            If Not IsNothing.IsNt(C_Valuta) Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                Prezzo.Focus()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Selects the whole amount on entry so a new value replaces it.
    ''' </summary>
    Private Sub Euro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Euro.Enter
        With Euro
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' On Enter (13) or Tab (9) the amount is passed through ControllaVirgola and rewritten by
    ''' FormatNumber with two decimals, and focus moves on to QuotaAmm.
    ''' </summary>
    Private Sub Euro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Euro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then 'Invio or Tab

            ' A conversion error is skipped so that focus still reaches QuotaAmm; the field then
            ' keeps whatever text it had reached.
            On Error Resume Next
            If Not IsNothing.IsNt(Euro.Text) Then
                ImportoConVirgola = Euro.Text
                ControllaVirgola(ImportoConVirgola)
                Euro.Text = FormatNumber(ImportoConVirgola, 2)

            Else
                ' Empty input is shown as a zero amount in comma-decimal form.
                Euro.Text = "0,00"

            End If

            QuotaAmm.Focus()

        End If

        ' The key code is written back unchanged, and the key is marked handled only when its code
        ' is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
