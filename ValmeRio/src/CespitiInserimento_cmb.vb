' Loads the form's account, currency and purchase-procedure combo boxes from SQL queries and keeps
' the form-level ids C_Conto, C_ContoFondo, C_ContoQuota, C_Valuta and C_Procedura matched to the
' text the boxes show. The radio buttons Option10, Option11 and Option12 choose how account rows
' are labelled, sorted and filtered. Every account query is built into the shared sql field and
' handed to CaricaCB, and the stored ids are then turned back into display text with CaricaValore.
' CaricaDcBitem fills DCBItem and then calls CaricaDcBItemAccantonamenti for DcBItemFondo and
' DcBItemQuota, so the three lists are refreshed together. Leaving Euro recomputes C_Procedura
' from the amount, a date taken from the form and a value derived from C_Progetto, and shows the
' result in DcProcAcq.
Partial Friend Class CespitiInserimento
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Builds one account query for both DcBItemFondo and DcBItemQuota, so the two lists hold the
    ''' same rows. DCBItem is not reloaded here, but its text is rewritten. Under Option12 and the
    ''' default branch, project 10000001 is kept alongside C_Progetto through OR. Under Option10,
    ''' Option11 and the default branch, the account returned by Id_ContoRecupero is also added.
    ''' </summary>
    Private Sub CaricaDcBItemAccantonamenti()
        ' Empty ids are set to 0, so the CaricaValore lookups at the end still receive a number to
        ' search for.
        If IsNothing.IsNt(C_Conto) Then
            C_Conto = 0
        End If
        If IsNothing.IsNt(C_ContoFondo) Then
            C_ContoFondo = 0
        End If
        If IsNothing.IsNt(C_ContoQuota) Then
            C_ContoQuota = 0
        End If

        ' With C_Progetto = 5 the filter reads (project 10000001 with the exclusions) or (project
        ' 5 with the same exclusions). With no project, only the first group remains. The
        ' exclusions drop accounts linked in tipoanagrafica or TabellaContiUtiliTransfersHq, and
        ' any account whose ContoReport ends in '.0'.
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
            sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If IsNothing.IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
                sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' Option10 puts ContoReport before NomeConto in the label and sorts in that order. The
            ' trailing OR adds the account with id Id_ContoRecupero() even when that account fails
            ' the project filter or the exclusions.
            If Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                ' Only one project is matched here: C_Progetto when present, otherwise 10000001.
                ' C_Progetto is appended on the same line, giving for example "idprogetto =  5".
                If IsNothing.IsNt(C_Progetto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_Progetto
                End If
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
            Else

                ' Uses the same filter as Option10, but labels and sorts rows name first.
                If Option11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNothing.IsNt(C_Progetto) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_Progetto
                    End If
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
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
                    sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    If IsNothing.IsNt(C_Progetto) = False Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " ("
                        sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
                        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                        sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                        sql = sql & vbCrLf & " )"
                    End If
                    ' This transfers exclusion sits outside the parentheses. Because AND binds
                    ' tighter than OR, a set project gives (10000001 group) OR (C_Progetto group
                    ' AND not in TabellaContiUtiliTransfersHq) OR recovery account. Without a
                    ' project the filter becomes (10000001 group AND not in
                    ' TabellaContiUtiliTransfersHq) OR recovery account.
                    sql = sql & vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
                    sql = sql & vbCrLf & " where tt.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " or ("
                    sql = sql & vbCrLf & " idconto =  " & Id_ContoRecupero()
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        ' The same query feeds both lists, with NomeConto as the display column and idconto as the
        ' value column.
        CaricaCB(DcBItemFondo, sql, "NomeConto", "idconto")
        CaricaCB(DcBItemQuota, sql, "NomeConto", "idconto")
        ' From here runtime errors are skipped, so a failed lookup leaves that combo's text
        ' unchanged and the remaining lookups still run.
        On Error Resume Next
        ' The text is built name first even under Option10, where the list rows show ContoReport
        ' first. An id of 0 is looked up like any other id.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DcBItemFondo.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
        DcBItemQuota.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
    End Sub

    ''' <summary>
    ''' Fills DCBItem with the accounts of a single project, under the same exclusions and without
    ''' the Id_ContoRecupero row. Option10 puts ContoReport first in both label and order. Option11,
    ''' Option12 and the default branch all build the same name-first query. Afterwards the Fondo
    ''' and Quota lists are refreshed and all three texts are set.
    ''' </summary>
    Private Sub CaricaDcBitem()

        If IsNothing.IsNt(C_Conto) Then
            C_Conto = 0
        End If
        If IsNothing.IsNt(C_ContoFondo) Then
            C_ContoFondo = 0
        End If
        If IsNothing.IsNt(C_ContoQuota) Then
            C_ContoQuota = 0
        End If
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            ' With C_Progetto = 5 the filter starts with (idprogetto = 5). When C_Progetto is
            ' empty, 10000001 is used instead.
            If IsNothing.IsNt(C_Progetto) = False Then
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

            If Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                If IsNothing.IsNt(C_Progetto) = False Then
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
            Else

                If Option11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    If IsNothing.IsNt(C_Progetto) = False Then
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
                    If IsNothing.IsNt(C_Progetto) = False Then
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
            End If
        End If
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' An error raised inside CaricaDcBItemAccantonamenti before its own On Error statement
        ' ends that call, and execution resumes with the text lookups below.
        On Error Resume Next
        CaricaDcBItemAccantonamenti()
        ' The texts are set again after the nested call, so these three values are the last ones
        ' written.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DcBItemFondo.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoFondo)
        DcBItemQuota.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoQuota)
    End Sub

    ''' <summary>
    ''' Loads every currency sorted by description and shows the one for C_Valuta, which defaults to
    ''' id 1001 when empty.
    ''' </summary>
    Private Sub CaricaDcValute()
        If IsNothing.IsNt(C_Valuta) Then
            C_Valuta = 1001
        End If
        sql = "select ID, descrizione from Valute order by descrizione"
        CaricaCB(DCValute, sql, "Descrizione", "ID")
        On Error Resume Next
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub

    ''' <summary>
    ''' Stores the committed id in C_Valuta and shows the item text. It then re-reads the
    ''' description from Valute by id and moves focus to Prezzo. A commit with no SelectedValue
    ''' changes nothing.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted

        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        If IsNothing.IsNt(C_Valuta) = False Then
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Call Prezzo.Focus()
        End If

    End Sub

    ''' <summary>
    ''' On entry the box shows the description for C_Valuta (1001 when empty) and selects all of it,
    ''' so typing replaces the whole text.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter

        If IsNothing.IsNt(C_Valuta) Then
            C_Valuta = 1001
        End If
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Call DCValute.Select(0, Len(DCValute.Text))
    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        ' Key code 13 is Enter. It restores the description of the current C_Valuta and moves to
        ' Prezzo, like a committed selection would. Other keys are left to the control.
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_Valuta) = False Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                Call Prezzo.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs each time Euro loses focus. Nothing changes when Euro or C_Progetto is empty.
    ''' </summary>
    Private Sub Euro_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Euro.Leave
        Dim Data1 As Date

        If IsNothing.IsNt(Euro.Text) Then
            Exit Sub
        End If
        If IsNothing.IsNt(C_Progetto) Then
            Exit Sub
        End If
        ' The first non-empty date wins, checked in the order DataInProcedura, DataTransazione,
        ' DataInstallazione, DataAcquisto. Rebuilding it with DateSerial keeps year, month and day
        ' and drops any time of day.
        If IsNothing.IsNt(DataInProcedura.Text) = False Then
            Data1 = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInProcedura.Text)))
        Else
            If IsNothing.IsNt(DataTransazione.Text) = False Then
                Data1 = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)))
            Else
                If IsNothing.IsNt(DataInstallazione.Text) = False Then
                    Data1 = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInstallazione.Text)))
                Else
                    If IsNothing.IsNt(DataAcquisto.Text) = False Then
                        Data1 = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataAcquisto.Text)))
                    End If
                End If
            End If
        End If

        ' The amount is passed as a Double, together with the currency label "Euro", the constant
        ' 1 and a value derived from C_Progetto. When IsNothing.IsNt reports Data1 as empty, Today
        ' is passed instead.
        If IsNothing.IsNt(Data1) = False Then
            C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Data1, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
        Else
            C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
        End If

        ' An empty result puts an error message into DcProcAcq in place of a description.
        If IsNothing.IsNt(C_Procedura) = False Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If
    End Sub

    ''' <summary>
    ''' Lists every procedure by description and shows the description for C_Procedura. C_Procedura
    ''' is first defaulted to 0, so the message branch runs only if IsNothing.IsNt also counts that
    ''' 0 as empty.
    ''' </summary>
    Private Sub CaricaDcProcAcq()
        If IsNothing.IsNt(C_Procedura) Then
            C_Procedura = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiProceduraAcquisti "
        sql = sql & vbCrLf & " ORDER BY Descrizione"

        CaricaCB(DcProcAcq, sql, "Descrizione", "ID")
        On Error Resume Next
        If IsNothing.IsNt(C_Procedura) = False Then
            DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If
    End Sub

    ''' <summary>
    ''' Only the displayed text follows the committed item. C_Procedura is not changed by this
    ''' handler.
    ''' </summary>
    Private Sub DcProcAcq_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProcAcq.SelectionChangeCommitted

        If DcProcAcq.SelectedValue Is Nothing Then
            Exit Sub
        End If

        DcProcAcq.Text = DcProcAcq.GetItemText(DcProcAcq.SelectedItem)

    End Sub

End Class
