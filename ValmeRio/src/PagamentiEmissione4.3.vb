' A Windows form for issuing payments, whose public WithEvents fields hold its text boxes, labels,
' combo boxes, buttons and progress bar. The SEPA checkbox handler keeps the bank list in DCBanca
' in step with the SEPA choice. When the box is checked, it tests the selected bank with F_Sepa
' and reads that bank's currency; a non-SEPA bank flips the form to foreign mode. Otherwise the
' list is reloaded with only SEPA accounts in currency 1001. When the box is cleared, the list is
' reloaded without those filters. State passes through the shared flags P_Sepa, P_euro and
' P_Estero, the codes C_banca, C_ValutaB and C_Valuta, and the sql string, and every path that
' does not exit early ends by calling CaricaDcBitem.
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    Public WithEvents NomeBD As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Intestatario As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Citta As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents C_CBI As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents C_SIA As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents DcStati As System.Windows.Forms.ComboBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents ImportoEmissione As System.Windows.Forms.TextBox
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents TextBox3 As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents C_CBI1 As System.Windows.Forms.TextBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents C_SIA1 As System.Windows.Forms.TextBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents ImportoEmissione1 As System.Windows.Forms.TextBox
    Public WithEvents lblLabels3 As System.Windows.Forms.Label
    Public WithEvents lblLabels4 As System.Windows.Forms.Label
    Public WithEvents TotaleDistinta As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar

    Private Sub CheckSepa_Click(sender As System.Object, e As System.EventArgs) Handles CheckSepa.Click

        If CheckSepa.CheckState = CheckState.Checked Then

            ' The bank check runs only when a bank is already selected. With no bank, C_ValutaB
            ' keeps whatever value it had before.
            If IsNt(C_banca) = False Then
                If F_Sepa(C_banca) = False Then
                    CheckSepa.CheckState = CheckState.Unchecked
                    CheckEstero.CheckState = CheckState.Checked
                    P_Sepa = False
                    P_Estero = True
                End If
                C_ValutaB = F_ValutaBanca(C_banca)
                C_Valuta = C_ValutaB
                ' The currency description is copied to both Valuta and DcValute so the two
                ' controls show the same currency.
                If IsNt(C_ValutaB) = False Then
                    Valuta.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
                    DcValute.Text = Valuta.Text
                End If
            End If
            ' A bank currency above 1001 clears the selected bank and its currency and sends focus
            ' back to DCBanca. For example, a currency of 1002 takes this path, and it returns
            ' before CaricaDcBitem.
            If C_ValutaB > 1001 Then
                C_ValutaB = 0
                C_banca = 0
                DCBanca.Focus()
                Exit Sub
            ElseIf CheckSepa.CheckState = CheckState.Checked Then
                CheckSepa.CheckState = CheckState.Checked
                CheckEuro.CheckState = CheckState.Checked
                CheckEstero.CheckState = CheckState.Unchecked
                P_Sepa = True
                P_euro = True
                P_Estero = False

                ' C_ValutaB is read again here because the code reaches this branch even when no
                ' bank was selected and the block above was skipped.
                C_ValutaB = F_ValutaBanca(C_banca)

                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto "
                sql = sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " ,C.IdGruppi"
                sql = sql & vbCrLf & " ,BS.IdValuta"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
                sql = sql & vbCrLf & " where "
                ' Id_StatoGlobale chooses the account filter. When it is 1, the filter keeps group
                ' C.IV.1.1 accounts under mastro 3, advance accounts, and branch 1. Otherwise it
                ' keeps group C.IV.1.2 accounts under mastro 3, and branches above 1.
                If Id_StatoGlobale = 1 Then
                    sql = sql & vbCrLf & "(( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
                Else
                    sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' )  Or (BS.Idsede > 1 ))"
                End If
                If P_Sepa = True Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & " And Not GC.BExcl = 1"
                ' The SEPA list is limited to accounts whose IdValuta is 1001. The unchecked
                ' branch has no such limit.
                sql = sql & vbCrLf & " And BS.IdValuta=1001"
                sql = sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"

                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
                ' After the combo is refilled, the text is reset from the current C_banca so the
                ' displayed bank stays the same.
                DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)

            End If

        Else

            'Se tolgo la spunta metto in cb le pe non sepa
            P_Sepa = False
            sql = "SELECT "
            sql = sql & vbCrLf & " C.idconto "
            sql = sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
            sql = sql & vbCrLf & " ,C.IdGruppi"
            sql = sql & vbCrLf & " ,BS.IdValuta"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " conti C"
            sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
            sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
            sql = sql & vbCrLf & " where "
            If Id_StatoGlobale = 1 Then
                sql = sql & vbCrLf & "(( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
            Else
                sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' )  Or (BS.Idsede > 1 ))"
            End If
            sql = sql & vbCrLf & " And Not GC.BExcl = 1"
            ' This filter follows P_Sepa, which this branch clears above, rather than the
            ' checkbox state.
            If P_Sepa = True Then
                sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
            End If
            sql = sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"

            ' With no SEPA or currency limit, this list shows accounts in every currency that
            ' passes the group and exclusion filters.
            CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)
            ' On this path only Valuta is refreshed, and DcValute keeps its previous text.
            If IsNt(C_banca) = False Then
                C_ValutaB = F_ValutaBanca(C_banca)
                If IsNt(C_ValutaB) = False Then
                    Valuta.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
                End If
            End If
        End If
        Call CaricaDcBitem()

    End Sub
End Class
