' Partial form class whose Command1 handler posts the invoice rows staged in the temporary table
' NomeTemp, and whose fields hold the form's controls. The handler checks the balance flags and
' the totals. It then rewrites the staged rows with SQL updates: negative amounts move to the
' opposite column, and payment, site, project and invoice number are stamped on every row. After
' that it calls Aggiorna_Iva, MemorizzaData and, for Intra invoices, the three Intra steps.
' Finally it empties NomeTemp and NomeTempTotali, resets the totals and invoice fields, and closes
' the form.
Imports System.Data.OleDb
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    Public WithEvents DescrizioneRiga As System.Windows.Forms.TextBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents TotaleContropartite As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents IvaNonDed As System.Windows.Forms.TextBox
    Public WithEvents TotaleFattura As System.Windows.Forms.TextBox
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents NrFattura As System.Windows.Forms.TextBox
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents Command4 As Button
    Public WithEvents Label16 As Label
    Public WithEvents Eurodare As TextBox
    Public WithEvents Label15 As Label
    Public WithEvents Euroavere As TextBox
    Public WithEvents saldoeuro As TextBox
    Public WithEvents saldo As TextBox
    Public WithEvents Label8 As Label
    Public WithEvents avere As TextBox
    Public WithEvents Label26 As Label
    Public WithEvents Dare As TextBox
    Public WithEvents Label27 As Label
    Public WithEvents S_budget As TextBox
    Public WithEvents Label28 As Label
    Public WithEvents Command1 As Button
    Public WithEvents Saldo1 As TextBox
    Public WithEvents Label4 As Label
    Public WithEvents Label6 As Label
    Public WithEvents NrPr As TextBox
    Public WithEvents Label42 As Label
    Public WithEvents CheckBox1 As CheckBox
    Public WithEvents DcBadge As ComboBox
    Public WithEvents Label43 As Label

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' When OraPuoi is False the entry is refused with S_WrongBalance before any table is
        ' touched.
        If OraPuoi = False Then
            MsgBox(S_WrongBalance)
            Exit Sub
        End If

        ' When IsNt holds for both euro totals, the handler returns without a message and without
        ' changing anything.
        If IsNt(Eurodare.Text) And IsNt(Euroavere.Text) Then

            Exit Sub

        End If
        ' Both balance boxes must not be non-IsNt at once, otherwise the entry is rejected as
        ' unbalanced.
        If Not IsNt(saldoeuro.Text) And Not IsNt(saldo.Text) Then
            MsgBox(S_WrongBalance)
            Exit Sub
        End If

        If IsNt(Id_SedeGlobale) Then IdSedeGlobal()

        ' A negative deposit is copied as a positive withdrawal, and the reverse follows on the
        ' next update. For example, deposit -50 with withdrawal 0 becomes deposit -50 with
        ' withdrawal 50, and the zeroing below then leaves deposit 0 with withdrawal 50. These
        ' copies must run before the zeroing, or the amount would be lost.
        TblInput = "update  " & NomeTemp & " set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " set europrelievi = eurodepositi * -1 where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set eurodepositi = europrelievi * -1 where europrelievi < 0"
        EseguiSqlComm(TblInput)
        'Ripristina spazi vuoti in bianco
        TblInput = "update  " & NomeTemp & " set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set eurodepositi =0  where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " set europrelievi =0  where europrelievi < 0"
        EseguiSqlComm(TblInput)
        ' Null payment ids become 0 first, so rows keep a number even when C_Pagamento is IsNt and
        ' the next update is skipped.
        TblInput = "update  " & NomeTemp & " set idpagamento =0  where idpagamento is null"
        EseguiSqlComm(TblInput)

        ' Each of these overwrites the column on every staged row, but only when the matching
        ' form-level value is set.
        If Not IsNt(C_Pagamento) Then EseguiSqlComm("update " & NomeTemp & " set    idpagamento = " & C_Pagamento)
        If Not IsNt(C_SedeCompetenza) Then EseguiSqlComm("update " & NomeTemp & " set    idsedecompetenza = " & C_SedeCompetenza)
        If Not IsNt(C_SedeAmm) Then EseguiSqlComm("update " & NomeTemp & " set    idsedeamm = " & C_SedeAmm)
        If Not IsNt(C_ProgettoRendiconto) Then EseguiSqlComm("update " & NomeTemp & " set    idprogettorendiconto = " & C_ProgettoRendiconto)
        'aggiorna fattura nelle righe
        EseguiSqlComm("Update  " & NomeTemp & " set numerofattura = " & C_fattura)
        ' Only rows with traiva 1 or above 97 get the description. "V" writes "Fattura N." and
        ' "VR" writes "Accr.N.". Both also copy the invoice number into NumerofatturaAcquisto.
        If tipoiva = "V" Then
            EseguiSqlComm("Update  " & NomeTemp & " set Description = 'Fattura N. " & C_fattura & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto =" & C_fattura)
        End If
        If tipoiva = "VR" Then
            EseguiSqlComm("Update  " & NomeTemp & " set Description = 'Accr.N. " & C_fattura & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto = " & C_fattura)
        End If
        'Aggiorna iva Acquisto
        Aggiorna_Iva()
        'Riporta da Acquisto in Conteneitore definitivo via query
        MemorizzaData()
        ' The Intra steps run only after MemorizzaData has posted the rows.
        If Intra = True Then
            Carica_Intra()
            Aggiorna_IvaIntra()
            Addebita_IvaIntra()
            ' Every V in tipoiva becomes A, so "VR" turns into "AR" for any later use of tipoiva.
            tipoiva = Replace(tipoiva, "V", "A")
        End If
        ' Azzera, the clearing of NomeTemp, Elimina_tmp and Prepara_inserimento run in this order
        ' before the fields are reset.
        Azzera()
        EseguiSqlComm("delete  from " & NomeTemp & "")
        Elimina_tmp()
        Prepara_inserimento()

        ' Totals are reset using the comma decimal format the form displays.
        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"
        Dare.Text = "0,00"
        avere.Text = "0,00"
        saldo.Text = "0,00"
        saldoeuro.Text = "0,00"
        Ref_Nr.Text = ""
        NumeroFattura.Text = ""
        DataFattura.Text = ""
        ' NomeTemp is emptied again, and the totals table NomeTempTotali is emptied as well.
        EseguiSqlComm("delete  from " & NomeTemp)
        EseguiSqlComm("delete from " & NomeTempTotali)

L0:
        ' The cursor is restored before the form closes.
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Close()

        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
        Resume Next
        Resume L0
    End Sub
End Class
