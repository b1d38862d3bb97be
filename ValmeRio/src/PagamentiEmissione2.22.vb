' Converts and stamps exchange-rate data for the payment list identified by Id_Distinta, and sets
' this form's captions for the client language. AggiornaTassoCambio works in the database through
' cn. It copies each row's bank-account currency into IdValutaB, then stores in TasscCBanca the
' ratio of the original currency's rate to the bank currency's rate. The four amount functions
' read the current row of rrcdPag and return a payment or withholding amount, either unchanged or
' multiplied by the factor from F_TassoIso for the row's value date. They share the class fields
' sql, cn, Id_Distinta and rrcdPag, so rrcdPag must be positioned on a row before any amount
' function is called.
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed sequence of updates on both payment tables, limited to rows whose
    ''' numerodistinta equals Id_Distinta. The order matters: the rate lookups below read IdValutaB,
    ''' which the first two statements fill from Banchesedi by matching idConto to IdBanca. A bank
    ''' with no Banchesedi row leaves IdValutaB NULL, and the scalar subquery expects at most one
    ''' Banchesedi row per idConto.
    ''' </summary>
    Private Sub AggiornaTassoCambio()
        'TasscCBanca
        sql = " UPDATE FornitoriEmettiPagamenti " &
            " SET IdValutaB =(SELECT IdValuta from Banchesedi where idConto =FornitoriEmettiPagamenti.IdBanca)"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        cn.Execute(sql)
        ' Same currency copy for PagamentiDistintaDefinitiva, the only table whose TasscCBanca is
        ' computed from rates below.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET IdValutaB =(SELECT IdValuta from Banchesedi where idConto =PagamentiDistintaDefinitiva.IdBanca)"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        cn.Execute(sql)
        ' Starts TasscCBanca as the original currency's rate. valute.Descrizione of IdValutaOr is
        ' matched against CambiInfoEuro.Isovaluta, and TOP 1 with Inizio descending picks the
        ' latest rate starting on or before DataPresentazione. If no such rate exists, the result
        ' is NULL.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET TasscCBanca ="
        sql = sql & vbCrLf & " (SELECT TOP 1 Tasso FROM  CambiInfoEuro Where Isovaluta="
        sql = sql & vbCrLf & "              (SELECT Descrizione FROM  valute"
        sql = sql & vbCrLf & "                WHERE "
        sql = sql & vbCrLf & "                (Id = PagamentiDistintaDefinitiva.IdValutaOr))"
        sql = sql & vbCrLf & "                AND  (Inizio <=  PagamentiDistintaDefinitiva.DataPresentazione)"
        sql = sql & vbCrLf & "                Order By INIZIO DESC"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        cn.Execute(sql)
        ' A NULL here would stay NULL through the division below, so a missing original-currency
        ' rate defaults to 1 first.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET TasscCBanca = 1"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND TasscCBanca IS NULL"
        cn.Execute(sql)
        ' Divides by the bank currency's rate, chosen by the same date rule, leaving
        ' rate(original)/rate(bank). For example, 1.10 over 0.88 stores 1.25, and when both
        ' currencies are the same the ratio is 1.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET TasscCBanca =TasscCBanca /"
        sql = sql & vbCrLf & " (SELECT TOP 1 Tasso FROM  CambiInfoEuro Where Isovaluta="
        sql = sql & vbCrLf & "              (SELECT Descrizione FROM  valute"
        sql = sql & vbCrLf & "                WHERE "
        sql = sql & vbCrLf & "                (Id = PagamentiDistintaDefinitiva.IdValutaB))"
        sql = sql & vbCrLf & "                AND  (Inizio <=  PagamentiDistintaDefinitiva.DataPresentazione)"
        sql = sql & vbCrLf & "                Order By INIZIO DESC"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        cn.Execute(sql)
        ' A missing bank-currency rate makes the quotient NULL, which is reset to 1 here.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET TasscCBanca = 1"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND TasscCBanca IS NULL"
        cn.Execute(sql)
        ' NOT > 0 catches zero and negative ratios. NULL rows would not match this test, which is
        ' why the two previous statements handle them.
        sql = " UPDATE PagamentiDistintaDefinitiva " &
            " SET   TasscCBanca = 1"
        sql = sql & vbCrLf & " WHERE not TasscCBanca > 0 AND  numerodistinta = " & Id_Distinta
        cn.Execute(sql)
        ' On FornitoriEmettiPagamenti the ratio is only ever set to 1, and only for rows whose
        ' IdValutaOR equals IdValuta (not IdValutaB). Other rows keep their existing TasscCBanca.
        sql = " UPDATE FornitoriEmettiPagamenti " &
        " SET   TasscCBanca = 1"
        sql = sql & vbCrLf & " WHERE  IdValutaOR=IdValuta AND  numerodistinta = " & Id_Distinta
        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Works on the current rrcdPag row. ImportoPagamento is returned as is when IdvalutaB is 1001
    ''' or equals IdvalutaOr; otherwise it is multiplied by the F_TassoIso factor.
    ''' </summary>
    Private Function ImportoAddebitoLordo() As Decimal
        If rrcdPag.Fields("IdvalutaB").Value = 1001 Then
            ImportoAddebitoLordo = rrcdPag.Fields("ImportoPagamento").Value
            Exit Function
        End If
        If rrcdPag.Fields("IdvalutaB").Value = rrcdPag.Fields("IdvalutaOr").Value Then
            ImportoAddebitoLordo = rrcdPag.Fields("ImportoPagamento").Value
            Exit Function
        End If
        ' StringaValuta turns both currency ids into the strings F_TassoIso takes. The factor is
        ' looked up for DataValuta, not the DataPresentazione used in AggiornaTassoCambio. For
        ' example, ImportoPagamento 200 with a factor of 0.9 returns 180; the Double product is
        ' converted to Decimal on return.
        Dim C As String = StringaValuta(rrcdPag.Fields("IdValutaB").Value)
        Dim CV As String = StringaValuta(rrcdPag.Fields("IdValutaOr").Value)
        Dim D As Date = rrcdPag.Fields("DataValuta").Value
        Dim T As Double = F_TassoIso(CV, D, C)
        ImportoAddebitoLordo = rrcdPag.Fields("ImportoPagamento").Value * T
        Exit Function
    End Function
    ''' <summary>
    ''' Follows the same path as ImportoAddebitoLordo, but on ImportoPagamentoVal. Its first
    ''' shortcut tests Idvaluta rather than IdvalutaB, while the same-currency shortcut and the
    ''' F_TassoIso conversion are unchanged.
    ''' </summary>
    Private Function ImportoAddebitoLordoVal() As Decimal
        If rrcdPag.Fields("Idvaluta").Value = 1001 Then
            ImportoAddebitoLordoVal = rrcdPag.Fields("ImportoPagamentoVal").Value
            Exit Function
        End If
        If rrcdPag.Fields("IdvalutaB").Value = rrcdPag.Fields("IdvalutaOr").Value Then
            ImportoAddebitoLordoVal = rrcdPag.Fields("ImportoPagamentoVal").Value
            Exit Function
        End If
        Dim C As String = StringaValuta(rrcdPag.Fields("IdValutaB").Value)
        Dim CV As String = StringaValuta(rrcdPag.Fields("IdValutaOr").Value)
        Dim D As Date = rrcdPag.Fields("DataValuta").Value
        Dim T As Double = F_TassoIso(CV, D, C)
        Dim X As Decimal = rrcdPag.Fields("TasscCBanca").Value
        ImportoAddebitoLordoVal = rrcdPag.Fields("ImportoPagamentoVal").Value * T
        Exit Function

    End Function
    ''' <summary>
    ''' Returns ImportoRitenuta unchanged only when Idvaluta is 1001. There is no same-currency
    ''' shortcut, so when IdValutaB equals IdValutaOr the amount still goes through F_TassoIso.
    ''' </summary>
    Private Function ImportoRitenuta() As Decimal
        If rrcdPag.Fields("Idvaluta").Value = 1001 Then
            ImportoRitenuta = rrcdPag.Fields("ImportoRitenuta").Value
            Exit Function
        End If
        Dim C As String = StringaValuta(rrcdPag.Fields("IdValutaB").Value)
        Dim CV As String = StringaValuta(rrcdPag.Fields("IdValutaOr").Value)
        Dim D As Date = rrcdPag.Fields("DataValuta").Value
        Dim T As Double = F_TassoIso(CV, D, C)
        ImportoRitenuta = rrcdPag.Fields("ImportoRitenuta").Value * T
        Exit Function
    End Function
    ''' <summary>
    ''' Uses the same test, field and factor as ImportoRitenuta, so for the same rrcdPag row both
    ''' functions return the same value.
    ''' </summary>
    Private Function ImportoRitenutaVal() As Decimal
        If rrcdPag.Fields("Idvaluta").Value = 1001 Then
            ImportoRitenutaVal = rrcdPag.Fields("ImportoRitenuta").Value
            Exit Function
        End If
        Dim C As String = StringaValuta(rrcdPag.Fields("IdValutaB").Value)
        Dim CV As String = StringaValuta(rrcdPag.Fields("IdValutaOr").Value)
        Dim D As Date = rrcdPag.Fields("DataValuta").Value
        Dim T As Double = F_TassoIso(CV, D, C)
        ImportoRitenutaVal = rrcdPag.Fields("ImportoRitenuta").Value * T
        Exit Function
    End Function
    ''' <summary>
    ''' Sets the captions of checkboxes, labels and tab pages from Id_LinguaClient. The codes EN,
    ''' ES, PO and FR have their own branches, and any other value gets the Italian texts in Case
    ''' Else.
    ''' </summary>
    Private Sub TraduciFormPagamentiEmissione2()
        ' With On Error Resume Next, a failing caption assignment is skipped and the remaining
        ' captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                CheckBox1.Text = "Int.Payment"
                CheckBox2.Text = "Payment In €"
                CheckSepa.Text = "SEPA"
                Label1.Text = "IBAN"
                Label12.Text = "SIA"
                Label13.Text = "CBI"
                Label2.Text = "Bank Name"
                Label21.Text = "Submit Payments"
                Label28.Text = "CVS Declaration: D to indicate that a decanalized CVS has already been issued; &"
                Label3.Text = "Account Nr."
                Label4.Text = "BIC - SWIFT"
                lblLabels0.Text = "Submission Date"
                lblLabels1.Text = "Account"
                lblLabels2.Text = "Value Date"
                lblLabels3.Text = "Disposal amount"
                lblLabels4.Text = "Total List"
                TabPage1.Text = "Edit list invoices in payment"
                TabPage2.Text = "Save SEPA List"
                TabPage3.Text = "Enter Non-SEPA Registration"
                TabPage4.Text = "Edit Personal Data"
                TabPage5.Text = "Currency Statistics Survey"

            Case "ES"
                CheckBox1.Text = "Pago al estero"
                CheckBox2.Text = "Pago em Euro"
                CheckSepa.Text = "SEPA"
                Label1.Text = "IBAN"
                Label12.Text = "SIA"
                Label13.Text = "CBI"
                Label2.Text = "Nome do banco"
                Label21.Text = "Emisión Pagos"
                Label28.Text = "Declaración CVS: D para indicar que ya se ha emitido un CVS decanalizado; &"
                Label3.Text = "C/Corriente"
                Label4.Text = "BIC-SWIFT"
                lblLabels0.Text = "Fecha Presentación"
                lblLabels1.Text = "Cuenta"
                lblLabels2.Text = "Fecha De Validacion"
                lblLabels3.Text = "Monto Presentación"
                lblLabels4.Text = "Total Factura"
                TabPage1.Text = "Enmendar lista de facturas en pago"
                TabPage2.Text = "Guardar lista SEPA"
                TabPage3.Text = "Ingrese al registro no SEPA"
                TabPage4.Text = "Datos personales correctos"
                TabPage5.Text = "Encuesta de estadísticas monetarias"

            Case "PO"
                CheckBox1.Text = "Pago Internacional"
                CheckBox2.Text = "Pago En €"
                CheckSepa.Text = "SEPA"
                Label1.Text = "IBAN"
                Label12.Text = "SIA"
                Label13.Text = "CBI"
                Label2.Text = "Nombre del banco"
                Label21.Text = "Emissão Pagamentos"
                Label28.Text = "Declaração CVS: D para indicar que já foi emitido um CVS descanalizado; &"
                Label3.Text = "Banco C/Corrente"
                Label4.Text = "BIC-SWIFT"
                lblLabels0.Text = "Dados Apresentação"
                lblLabels1.Text = "Conta"
                lblLabels2.Text = "Valor Data"
                lblLabels3.Text = "Montante Apresentação"
                lblLabels4.Text = "Bill total"
                TabPage1.Text = "Correção lista de faturas em pagamento"
                TabPage2.Text = "Guardar lista SEPA"
                TabPage3.Text = "Insira o registo não SEPA"
                TabPage4.Text = "Dados pessoais corretos"
                TabPage5.Text = "Pesquisa de estatísticas monetárias"

            Case "FR"
                CheckBox1.Text = "Paiement international"
                CheckBox2.Text = "Paiement En €"
                CheckSepa.Text = "SEPA"
                Label1.Text = "IBAN"
                Label12.Text = "SIA"
                Label13.Text = "CBI"
                Label2.Text = "Nom de banque"
                Label21.Text = "Emission paiement"
                ' ChrW(160) puts non-breaking spaces before the colon and semicolon, so French
                ' punctuation does not wrap onto a new line apart from its word.
                Label28.Text = "Déclaration CVS" & ChrW(160) & ":" & ChrW(160) & "D pour indiquer qu'un CVS décanalisé a déjà été émis" & ChrW(160) & "; &"
                Label3.Text = "C/bancaire"
                Label4.Text = "BIC-SWIFT"
                lblLabels0.Text = "Présentation de données"
                lblLabels1.Text = "Compte"
                lblLabels2.Text = "Date de valeur"
                lblLabels3.Text = "Montant Présentation"
                lblLabels4.Text = "Bill total"
                TabPage1.Text = "Correction la liste des factures en paiement"
                TabPage2.Text = "Entrez la liste SEPA"
                TabPage3.Text = "Entrez l'enregistrement non-SEPA"
                TabPage4.Text = "Corriger les données personnelles"
                TabPage5.Text = "Enquête sur les statistiques monétaires"

            Case Else
                CheckBox1.Text = "Pag. Estero"
                CheckBox2.Text = "Pag. in Euro"
                CheckSepa.Text = "Pag. SEPA"
                Label1.Text = "IBAN"
                Label12.Text = "Codice SIA"
                Label13.Text = "Codice CBI"
                Label2.Text = "Nome Banca"
                Label21.Text = "Emissione Pagamenti"
                Label28.Text = "Dichiarazione CVS: D per indicare che è già stata emessa una CVS decanalizzata; &"
                Label3.Text = "C/Corrente"
                Label4.Text = "BIC - SWIFT"

                lblLabels0.Text = "Data Presentazione"
                lblLabels1.Text = "Conto"
                lblLabels2.Text = "Data Valuta"
                lblLabels3.Text = "Importo Presentazione"
                lblLabels4.Text = "Totale Distinta"
                TabPage1.Text = "Correzione Fatture in Pagamento"
                TabPage2.Text = "Registrazione Distinta SEPA"
                TabPage3.Text = "Registrazione Distinta Non SEPA"
                TabPage4.Text = "Correggi Anagrafica"
                TabPage5.Text = "Rilevazione Statistiche Valutarie"


        End Select

    End Sub

End Class
