' Puts the captions of the I_PD_Fondi screen into the client's language. The routine first asks
' TreatForms.IsLd whether that screen is loaded. If it is, it switches on the shared
' Id_LinguaClient value and, in one With block per language, writes a fixed literal to the Text
' property of each label, button, frame, combo, radio button and tab page. It returns nothing and
' keeps nothing; its only effect is the captions left on the form. Because it only overwrites
' text, callers may run it again whenever the screen is open or the language value changes.
Partial Module I_PD_Variabili
    'If Form I_PD_Fondi is open

    Public Sub TraduciFormI_PD_Fondi()

        ' Sets every caption on I_PD_Fondi for the client language and keeps no state, so calling
        ' it again after the language changes overwrites the captions. With Resume Next, an
        ' assignment that raises is skipped and the remaining ones still run. That caption keeps
        ' its previous text, and no error reaches the caller.
        On Error Resume Next

        ' Namef is the name passed to the load check. It has to name the same form the With blocks
        ' write to; otherwise the check tests one screen while the captions go to another.
        Dim Namef As String

        ' The literal is typed by hand, so it does not follow a rename of the form. The compiler
        ' catches a stale With target below, but not a stale string here; after a rename, this
        ' value and the four With targets have to change together.
        Namef = "I_PD_Fondi"

        'Check on Forms
        If Not TreatForms.IsLd(Namef) Then
            ' Leaving before the Select means no control is touched when the check reports the
            ' screen as not loaded.
            Exit Sub
        End If

        ' The code is read once per call and exactly one branch runs. Only "EN", "ES", "PO" and
        ' "FR" have their own branch. Any other value, for example "DE", goes to Case Else and
        ' gets the Italian captions.
        Select Case Id_LinguaClient

            ' Every branch sets the same controls. A control added to only some branches keeps
            ' the caption of whichever language last set it.
            Case "EN"

            ' A With expression is evaluated once when the block starts, so every member access
            ' down to End With reaches the same form object. When the form is referenced by its
            ' own type, a control name that does not exist fails at compile time, so On Error
            ' Resume Next never gets to skip it. Resume Next only skips failures that happen while
            ' an assignment runs.
            With I_PD_Fondi

            ' Lines are grouped by control-name prefix and sorted as text, so ACVLabel10 comes
            ' before ACVLabel2. Order has no effect on the result. Keeping the same order in all
            ' five branches lets them be compared line by line.
            .ACVLabel1.Text = "Date"
            ' ACVLabel10 and ACVLabel22 are a pair of captions in every branch: here "Field" and
            ' "Branch", and in the Italian fallback "Sede Amministrativa" and "Sede Competenza".
            ' When you edit one, check the other so the two labels still read differently next to
            ' each other.
            .ACVLabel10.Text = "Field"
            .ACVLabel14.Text = "Account to be debited"
            ' ACVLabel15 and ACVLabel26 carry identical text in each of the five branches:
            ' "Transaction No" here, "N° transazione" in the fallback. Keep them equal when you
            ' change either one.
            .ACVLabel15.Text = "Transaction No"
            ' The € sign here and the accented letters in the other branches depend on the
            ' compiler reading this file in the encoding it was saved in. Under a different code
            ' page they turn into other characters on screen.
            .ACVLabel18.Text = "Expend. in €"
            ' "Project" is written separately into many groups, for example ACVLabel2, CNGCLabel2
            ' and CNGCLabel16, FPLabel1, Label39 and TONGLabel2 and TONGLabel16. Changing the
            ' English word means editing each of these lines; no single constant feeds them.
            .ACVLabel2.Text = "Project"
            ' In this branch ACVLabel20 and FRLLabel4 both read "Gross received". In the other
            ' branches they follow their own separate literals, so keeping them in step is done by
            ' hand.
            .ACVLabel20.Text = "Gross received"
            .ACVLabel21.Text = "Purchase of foreign currency"
            .ACVLabel22.Text = "Branch"
            .ACVLabel23.Text = "Currency"
            ' ACVLabel24 and FRLLabel12 share "Expenditures" in English. ACVLabel25, FRLLabel13
            ' and IDLabel13 share "Account to be credited", and ACVLabel14 and TRLabel13 share
            ' "Account to be debited". Edits to this wording need to be repeated on each of those
            ' lines.
            .ACVLabel24.Text = "Expenditures"
            .ACVLabel25.Text = "Account to be credited"
            .ACVLabel26.Text = "Transaction No"
            .ACVLabel27.Text = "BADGE"
            .ACVLabel3.Text = "Net €"
            ' ACVLabel6 spells out the amount caption with the € sign. ACVLabel3 above uses the
            ' shorter "Net €" form, and the two are set independently.
            .ACVLabel6.Text = "Amount in €"

            ' Button1, Button25 and Button5 read "Sitgen" in every branch. ACVLabel27, THqHqLabel9
            ' and TRLabel27 read "BADGE" wherever they are set. Changing any of these means
            ' editing all five branches.
            .Button1.Text = "Sitgen"
            .Button25.Text = "Sitgen"
            ' Only the Text of these buttons changes. Their click handlers, Enabled state and size
            ' are not touched by this routine, so a longer translation may need more room than the
            ' button gives it.
            .Button3.Text = "Accounts By Branches"
            .Button4.Text = "Book-Keeping"
            .Button5.Text = "Sitgen"
            ' Button6 gets its caption here in all five branches, but whatever it switches on the
            ' tabs is handled elsewhere. Translating the caption changes nothing about what a
            ' click does.
            .Button6.Text = "Enable Tabs"

            ' CheckT reads "Check" in this branch and also in the Italian fallback; ES, PO and FR
            ' give it their own word.
            .CheckT.Text = "Check"
            ' CNGCCombo4, TCOMCombo4 and TCOMCombo7 get the same prompt word in each branch:
            ' "Select", "Selecione", "Seleccionar", "Sélectionner" or "Seleziona". Setting Text
            ' places the prompt in the combo's displayed text rather than adding a list item, and
            ' running the routine again writes the prompt back over what the combo showed.
            .CNGCCombo4.Text = "Select"
            ' The Italian fallback writes the same English "Change of currency" into
            ' CNGCDescrizione, so a user on the fallback sees this caption in English.
            .CNGCDescrizione.Text = "Change of currency"

            ' CNGCFrame5 and CNGCFrame7 have matching TCOMFrame5 and TCOMFrame7 lines further
            ' down, with the same text in each branch. Editing one frame caption usually means
            ' editing its partner in the TCOM group.
            .CNGCFrame5.Text = "Change"
            .CNGCFrame7.Text = "Currency received"

            .CNGCLabel1.Text = "Date"
            ' CNGCLabel10 and CNGCLabel11 get identical text in every branch, for example "Field"
            ' here and "Branche débité" in FR. The same holds for TCOMLabel10 and TCOMLabel11.
            .CNGCLabel10.Text = "Field"
            .CNGCLabel11.Text = "Field"
            ' CNGCLabel12 and CNGCLabel19 also share their text in every branch, for example
            ' "Exchange Rate" here and "Tasso di Cambio" in the fallback. TCOMLabel12 and
            ' TCOMLabel19 follow the same rule.
            .CNGCLabel12.Text = "Exchange Rate"

            .CNGCLabel13.Text = "Account"
            .CNGCLabel14.Text = "Debit to"
            ' CNGCLabel16 matches CNGCLabel2 in every branch, and TCOMLabel16 matches TCOMLabel2,
            ' so both project labels of each group always read alike.
            .CNGCLabel16.Text = "Project"

            .CNGCLabel17.Text = "Net received"
            .CNGCLabel18.Text = "Local Expenditure"
            .CNGCLabel19.Text = "Exchange Rate"

            .CNGCLabel2.Text = "Project"
            .CNGCLabel20.Text = "Received"
            .CNGCLabel21.Text = "Exchange of currency"

            ' CNGCLabel22 and CNGCLabel3 share one caption in each branch: "Branch" here, "
            ' Filial" with a leading space in ES, "Rama" in PO, "Oficine" in FR and "Sede" in the
            ' fallback.
            .CNGCLabel22.Text = "Branch"
            .CNGCLabel23.Text = "Currency"
            .CNGCLabel24.Text = "Expenditure"

            .CNGCLabel25.Text = "Credit to"
            ' "Rkd Nr." is kept as written in this branch, in PO and in the fallback. ES writes it
            ' with the º character, and FR replaces it with a French phrase.
            .CNGCLabel26.Text = "Rkd Nr."
            .CNGCLabel3.Text = "Branch"

            .CNGCLabel30.Text = "Change difference"
            .CNGCLabel31.Text = "Difference"
            ' "F10" and "F11" appear only inside caption text here. This routine binds no key, so
            ' changing what those keys do elsewhere will not update the captions, and the captions
            ' will not change the keys.
            .CNGCLabel32.Text = "InforEuro F10"

            .CNGCLabel4.Text = "Currency"
            .CNGCLabel5.Text = "Description"
            .CNGCLabel6.Text = "Amount in Currency"
            .CNGCLabel7.Text = "Use InforEuro/OER"
            .CNGCLabel8.Text = "Contra Value in € F10 - F11"
            ' CNGCLabel9, TCOMLabel9 and TONGLabel15 carry one identical caption in each branch.
            ' In this branch and the fallback it has two spaces after "LiFo". The spaces are part
            ' of the literal, so a text search for the caption must include both.
            .CNGCLabel9.Text = "Contra Value LiFo  in €"

            ' The Fhq group starts here; FhqLabel1 is the date caption and FhqLabel15 the report
            ' date. The two date captions are separate literals in every branch.
            .FhqLabel1.Text = "Date"
            .FhqLabel11.Text = "Record no."
            .FhqLabel13.Text = "Account"
            ' FhqLabel14 and FhqLabel22 read "Field charged" and "Office Charged" here. In PO both
            ' get "Oficina cargada", so there the two captions look the same on screen.
            .FhqLabel14.Text = "Field charged"
            .FhqLabel15.Text = "Report Date"

            .FhqLabel18.Text = "Currency"
            .FhqLabel19.Text = "Rate"
            ' FhqLabel2 follows the project wording of this branch; in the PO branch the group
            ' uses "Proyecto" for it, as CNGCLabel2 and IDLLabel2 do there.
            .FhqLabel2.Text = "Project"

            .FhqLabel20.Text = "Account for Transfers"
            ' "Receiving Loan  to Branch" has two spaces between "Loan" and "to". The fallback
            ' repeats the same English literal, double space included, for FhqLabel21.
            .FhqLabel21.Text = "Receiving Loan  to Branch"
            .FhqLabel22.Text = "Office Charged"

            .FhqLabel3.Text = "Description"

            ' "GrossAmount" is written without a space, and IPR_Label4, THqHqLabel4 and TLHQLabel4
            ' use the same spelling in this branch. Changing it in one place leaves the others as
            ' they are.
            .FhqLabel4.Text = "GrossAmount"
            .FhqLabel7.Text = "Net €"

            ' In this group the numbering differs from the others: FPLabel1 holds the project
            ' caption and FPLabel2 the date, while most groups put the date on label 1. Copying
            ' lines between groups by number would swap these two.
            .FPLabel1.Text = "Project"
            .FPLabel11.Text = "Description"
            .FPLabel2.Text = "Date"

            .FPLabel21.Text = "Contract Donor"
            .FPLabel22.Text = "Branch"
            .FPLabel23.Text = "Field"
            .FPLabel3.Text = "Currency"
            ' FPLabel4 and FPLabel8 form the debit and credit pair of this group: "Debit" and
            ' "Credit" here, "Dare" and "Avere" in the fallback.
            .FPLabel4.Text = "Debit"
            .FPLabel5.Text = "Donor"
            .FPLabel6.Text = "Total Project"

            .FPLabel8.Text = "Credit"
            ' FRLLabel1 is the report date and FRLLabel9 the accounting date, so this group shows
            ' two separate date captions that have to stay distinct in every language.
            .FRLLabel1.Text = "Report Date"
            .FRLLabel11.Text = "Transaction No"
            .FRLLabel12.Text = "Expenditures"
            .FRLLabel13.Text = "Account to be credited"

            .FRLLabel14.Text = "Deb/Creditor"
            .FRLLabel18.Text = "Currency"
            ' FRLLabel19 reads "Rate computed" here, while most other groups use the single word
            ' "Rate" or "Exchange Rate" for their rate caption.
            .FRLLabel19.Text = "Rate computed"
            .FRLLabel2.Text = "Project"

            .FRLLabel20.Text = "Account funds transfer"
            .FRLLabel21.Text = "Transfers"
            .FRLLabel22.Text = "Branch"

            .FRLLabel24.Text = "Field"
            ' FRLLabel3 reads "Use InforEuro" here. CNGCLabel7, TCOMLabel7 and TONGLabel7 carry
            ' similar captions, but each is its own literal and may differ slightly between
            ' groups.
            .FRLLabel3.Text = "Use InforEuro"
            .FRLLabel30.Text = "Exchange difference"
            .FRLLabel31.Text = "Exchange Diff. InforEuro"
            ' FRLLabel32 reads "Val. InforEuro" in all five branches, so this caption does not
            ' change with the language.
            .FRLLabel32.Text = "Val. InforEuro"

            .FRLLabel4.Text = "Gross received"
            .FRLLabel5.Text = "Description"
            .FRLLabel6.Text = "Local Expenditures"
            ' FRLLabel7 and TRLabel7 carry identical text in every branch, for example "€ net
            ' sent" here and "€ netti inviati" in the fallback.
            .FRLLabel7.Text = "€ net sent"
            .FRLLabel8.Text = "Net received"
            .FRLLabel9.Text = "Date Accounting"

            ' The ID group starts here; IDLabel1 is its date caption and IDLabel2 its project
            ' caption, following the usual numbering rather than the FP layout.
            .IDLabel1.Text = "Date"
            ' IDLabel11 and IDLabel4 get the same transaction-number caption in every branch, so
            ' this group shows that caption twice.
            .IDLabel11.Text = "Transaction No"
            .IDLabel13.Text = "Account to be credited"

            .IDLabel18.Text = "Currency"
            .IDLabel19.Text = "Rate"
            .IDLabel2.Text = "Project"

            ' IDLabel21 reads "Cashed Donor" here; each branch words it separately, for example
            ' "Incasso Donor" in the fallback.
            .IDLabel21.Text = "Cashed Donor"
            .IDLabel22.Text = "Branch"
            .IDLabel24.Text = "Field"

            .IDLabel3.Text = "Installment received"
            .IDLabel4.Text = "Transaction No"
            .IDLabel5.Text = "Donor"

            ' IDLabel7 starts with the € sign here and in ES, FR and the fallback, so it depends
            ' on the file encoding like the other € captions.
            .IDLabel7.Text = "€ cashed"
            .IDLabel8.Text = "Net received"
            .IDLabel9.Text = "Description"

            ' The IDL group starts here. Its numbering includes IDLLabel99, which sits outside the
            ' 1 to 22 range the rest of the group uses.
            .IDLLabel1.Text = "Date"
            ' IDLLabel11 and IDLLabel4 share one caption in every branch: "Record no." here,
            ' "Registro N." in ES, "Registro Nr." in PO, "Enregistrez Nr." in FR and "Record Nr."
            ' in the fallback.
            .IDLLabel11.Text = "Record no."
            .IDLLabel13.Text = "To Account."

            .IDLLabel19.Text = "Rate"
            .IDLLabel2.Text = "Project"
            .IDLLabel21.Text = "Cash from Donor on Field"

            .IDLLabel22.Text = "Branch"
            .IDLLabel3.Text = "Account Payable v/Donor"
            .IDLLabel4.Text = "Record no."

            .IDLLabel5.Text = "Field charged"
            .IDLLabel6.Text = "Donor"
            .IDLLabel7.Text = "Currency"

            .IDLLabel8.Text = "Amount"
            .IDLLabel9.Text = "Description"
            ' IDLLabel99 gets the value-in-euro caption; in each branch it is written on its own
            ' line at the end of the IDL group.
            .IDLLabel99.Text = "Value in €"

            ' In this branch the IPR_ and THqHq groups carry identical captions line for line, and
            ' THqHqLabel9 is the only member without an IPR_ counterpart. ES, PO and FR keep the
            ' same match; the fallback differs only at label 3.
            .IPR_Label1.Text = "Date"
            .IPR_Label10.Text = "Received"
            .IPR_Label11.Text = "Record no."
            .IPR_Label12.Text = "Expenses"
            ' "From  Account" has two spaces between the words. THqHqLabel13 and TLHQLabel13
            ' repeat the same literal, so a search must include both spaces.
            .IPR_Label13.Text = "From  Account"
            .IPR_Label14.Text = "Field charged"
            .IPR_Label15.Text = "Report Date"

            .IPR_Label18.Text = "Currency"
            .IPR_Label19.Text = "Rate"
            .IPR_Label2.Text = "Project"
            .IPR_Label20.Text = "Account for Transfers"
            ' IPR_Label21 and THqHqLabel21 share "Transfers Sent between Office"; TLHQLabel21, in
            ' the same position of its group, gets a different caption.
            .IPR_Label21.Text = "Transfers Sent between Office"

            .IPR_Label22.Text = "Office Charged"
            .IPR_Label3.Text = "Description"
            .IPR_Label4.Text = "GrossAmount"
            .IPR_Label6.Text = "Local Expenses"

            .IPR_Label7.Text = "Net €"
            .IPR_Label8.Text = "Net Amount"
            ' Label21 reads "Double entry" here; the fallback writes it as the single word
            ' "PartitaDoppia".
            .Label21.Text = "Double entry"

            ' Label24 through Label28 carry section titles for the screen. Each is a separate
            ' literal per branch, so a retitled section has to be changed five times.
            .Label24.Text = "Movements of Project Funds"
            .Label25.Text = "Loans Between Pr."
            .Label26.Text = "Funds Transferred To Hq"

            .Label27.Text = "Funds Av. In Foreign Currency"
            .Label28.Text = "Funds Allocated To Projects"
            ' Label29 and Label42 form a range pair: "To" and "From" here, "A" and "Da" in the
            ' fallback. Keep them as a matching pair when you reword either.
            .Label29.Text = "To"

            .Label30.Text = "Currency"
            .Label31.Text = "Field"
            .Label32.Text = "Balances Cash from Donor"
            .Label33.Text = "Transfers"
            .Label34.Text = "Available Currencies"

            .Label35.Text = "Reimburse to NGO"
            .Label36.Text = "Transfers to Branch"
            ' Label37 reads "String" here and is translated in every branch: "Cadena", "Corda",
            ' "Chaîne" and "Stringa".
            .Label37.Text = "String"
            .Label38.Text = "Branch"
            .Label39.Text = "Project"

            .Label40.Text = "Amount"
            ' Label41 gets the last-record-number caption; its length varies widely between
            ' branches, for example "Último Número de inscripción." in ES.
            .Label41.Text = "Last Rcd. Number"
            .Label42.Text = "From"
            .Label43.Text = "Balances"

            ' This branch writes the caption as one literal with an ordinary space after the
            ' colon. Only FR builds it by concatenation with ChrW(160).
            .RadioButton1.Text = "View: Digit B.Items"
            ' The arrow "A---->Z" is plain ASCII inside the literal and is repeated unchanged in
            ' every branch.
            .RadioButton2.Text = "Only B.Items Project A---->Z"
            .RadioButton3.Text = "Clear filters"

            ' Tab page captions become the tab headers. With the default WinForms tab sizing, each
            ' header is as wide as its text, so a longer translation can push later tabs along the
            ' strip.
            .TabPage1.Text = "Loan to Projects"
            .TabPage14.Text = "Project Subscription"
            .TabPage15.Text = "Cash from Donor HQ"
            .TabPage16.Text = "Cash From Donor Loco"
            .TabPage17.Text = "Purchase Currency in HQ"
            .TabPage18.Text = "Transfers from HQ"
            .TabPage19.Text = "Transfers Received"
            .TabPage2.Text = "Funds received in HQ"
            .TabPage20.Text = "Change of Currency/Project Loan"
            .TabPage21.Text = "Refund to ONG"
            .TabPage22.Text = "Send funds to HQ"
            ' TabPage23 and TCOMLabel21 read "Compensazioni" in this branch, the same text as in
            ' the Italian fallback.
            .TabPage23.Text = "Compensazioni"
            .TabPage25.Text = "Loans between Branches"
            ' TabPage3 is the views tab; ViewCommand5, ViewCommand6 and ViewRB1 to ViewRB8 near
            ' the end of each branch carry the captions that go with it.
            .TabPage3.Text = "Views"

            ' TCOMCombo4 and TCOMCombo7 get the same prompt as CNGCCombo4 above, in this branch
            ' and in every other.
            .TCOMCombo4.Text = "Select"
            .TCOMCombo7.Text = "Select"
            ' TCOMDescrizione gets this same English text in all five branches, so it does not
            ' change with the language.
            .TCOMDescrizione.Text = "Compensations between projects"
            ' TCOMFrame5 and TCOMFrame7 match CNGCFrame5 and CNGCFrame7 in each branch, for
            ' example "Change" and "Currency received" here.
            .TCOMFrame5.Text = "Change"
            .TCOMFrame7.Text = "Currency received"

            ' The TCOM group uses the same numbering as the CNGC group and mostly the same
            ' captions. In this branch they differ only at labels 7, 8, 17, 21 and 32; for
            ' example, CNGCLabel8 adds "F10 - F11" and TCOMLabel8 does not.
            .TCOMLabel1.Text = "Date"
            .TCOMLabel10.Text = "Field"
            .TCOMLabel11.Text = "Field"
            .TCOMLabel12.Text = "Exchange Rate"
            .TCOMLabel13.Text = "Account"
            .TCOMLabel14.Text = "Debit to"
            .TCOMLabel16.Text = "Project"
            .TCOMLabel17.Text = "Net Received"
            .TCOMLabel18.Text = "Local Expenditure"
            .TCOMLabel19.Text = "Exchange Rate"
            .TCOMLabel2.Text = "Project"
            .TCOMLabel20.Text = "Received"
            .TCOMLabel21.Text = "Compensazioni"
            .TCOMLabel22.Text = "Branch"
            .TCOMLabel23.Text = "Currency"
            .TCOMLabel24.Text = "Expenditure"
            .TCOMLabel25.Text = "Credit to"
            .TCOMLabel26.Text = "Rkd Nr."
            .TCOMLabel3.Text = "Branch"
            .TCOMLabel30.Text = "Change difference"
            .TCOMLabel31.Text = "Difference"
            ' TCOMLabel32 and TONGLabel32 read "InforEuro" in all five branches, while CNGCLabel32
            ' adds "F10" and in ES and PO uses "InfoEuro".
            .TCOMLabel32.Text = "InforEuro"
            .TCOMLabel4.Text = "Currency"
            .TCOMLabel5.Text = "Description"
            .TCOMLabel6.Text = "Amount in Currency"
            .TCOMLabel7.Text = "Use InforEuro"
            .TCOMLabel8.Text = "Contra Value in €"
            .TCOMLabel9.Text = "Contra Value LiFo  in €"

            ' THqHq repeats the IPR_ captions shown above. A wording change in one of these two
            ' groups normally has to be copied into the other to keep them equal.
            .THqHqLabel1.Text = "Date"
            .THqHqLabel10.Text = "Received"
            .THqHqLabel11.Text = "Record no."
            .THqHqLabel12.Text = "Expenses"
            .THqHqLabel13.Text = "From  Account"
            .THqHqLabel14.Text = "Field charged"
            .THqHqLabel15.Text = "Report Date"

            .THqHqLabel18.Text = "Currency"
            .THqHqLabel19.Text = "Rate"
            .THqHqLabel2.Text = "Project"
            .THqHqLabel20.Text = "Account for Transfers"
            .THqHqLabel21.Text = "Transfers Sent between Office"

            .THqHqLabel22.Text = "Office Charged"
            .THqHqLabel3.Text = "Description"
            .THqHqLabel4.Text = "GrossAmount"
            .THqHqLabel6.Text = "Local Expenses"

            .THqHqLabel7.Text = "Net €"
            .THqHqLabel8.Text = "Net Amount"
            .THqHqLabel9.Text = "BADGE"

            ' The TLHQ group follows the THqHq layout. In this branch it differs only at label 21
            ' ("Loan Sent to Branch") and label 6 ("Expend."), and it has no label 9.
            .TLHQLabel1.Text = "Date"
            .TLHQLabel10.Text = "Received"
            .TLHQLabel11.Text = "Record no."
            .TLHQLabel12.Text = "Expenses"

            .TLHQLabel13.Text = "From  Account"
            .TLHQLabel14.Text = "Field charged"
            .TLHQLabel15.Text = "Report Date"

            .TLHQLabel18.Text = "Currency"
            .TLHQLabel19.Text = "Rate"
            .TLHQLabel2.Text = "Project"
            .TLHQLabel20.Text = "Account for Transfers"
            ' TLHQLabel21 is the heading caption of this group; its text differs from THqHqLabel21
            ' in every branch.
            .TLHQLabel21.Text = "Loan Sent to Branch"

            .TLHQLabel22.Text = "Office Charged"
            .TLHQLabel3.Text = "Description"
            .TLHQLabel4.Text = "GrossAmount"
            .TLHQLabel6.Text = "Expend."

            .TLHQLabel7.Text = "Net €"
            .TLHQLabel8.Text = "Net Amount"
            ' TONGFrame5 and TONGFrame7 are the payment and income frames: "Payment" and "Income"
            ' here, "Pagamento" and "Introito" in the fallback.
            .TONGFrame5.Text = "Payment"
            .TONGFrame7.Text = "Income"

            .TONGLabel1.Text = "Date"
            ' TONGLabel10 and TONGLabel11 share one caption in each branch, as do TONGLabel22 and
            ' TONGLabel3, and TONGLabel2 and TONGLabel16.
            .TONGLabel10.Text = "Field"
            .TONGLabel11.Text = "Field"
            .TONGLabel12.Text = "Exchange Rate"

            ' TONGLabel14 is the debit account and TONGLabel25 the credit side, so each branch
            ' needs two distinct captions for them.
            .TONGLabel14.Text = "Debit account"
            .TONGLabel15.Text = "Contra Value LiFo  in €"
            .TONGLabel16.Text = "Project"

            .TONGLabel17.Text = "Net received"
            ' TONGLabel18 and TONGLabel24 carry identical text in every branch, for example
            ' "Expenses" here and "Dépenses Loco" in FR.
            .TONGLabel18.Text = "Expenses"
            ' TONGLabel19 reads "Exch. Rate" here while TONGLabel12 reads "Exchange Rate". Unlike
            ' the CNGC and TCOM pairs, these two are not kept equal in English.
            .TONGLabel19.Text = "Exch. Rate"

            .TONGLabel2.Text = "Project"
            .TONGLabel20.Text = "Cashed"
            ' TONGLabel21 is the heading of this group. The English literal has two spaces after
            ' "Ong"; those spaces are part of the caption as written.
            .TONGLabel21.Text = "Reimbursement to Ong  advanced exp."

            .TONGLabel22.Text = "Branch"
            .TONGLabel23.Text = "Currency"
            .TONGLabel24.Text = "Expenses"
            .TONGLabel25.Text = "Income Credit"
            .TONGLabel26.Text = "Rkd Nr."
            .TONGLabel27.Text = "Donor"

            .TONGLabel3.Text = "Branch"
            .TONGLabel30.Text = "Exchange difference"
            .TONGLabel31.Text = "Exchange Diff."
            .TONGLabel32.Text = "InforEuro"

            .TONGLabel4.Text = "Currency"
            .TONGLabel6.Text = "Amount in Currency"
            .TONGLabel7.Text = "Use InforEuro"
            ' TONGLabel8 reads "Value" here; each branch writes its own word, and the fallback's
            ' is "Valore in".
            .TONGLabel8.Text = "Value"
            .TONGLabel9.Text = "Description"

            ' TRFrame1 shows "Euro" in every branch.
            .TRFrame1.Text = "Euro"

            ' The TR group starts with its date caption; TRLabel2 is the project caption,
            ' following the usual numbering.
            .TRLabel1.Text = "Date"
            .TRLabel10.Text = "Net sent"
            .TRLabel11.Text = "Transaction No"
            .TRLabel12.Text = "Expense account"
            .TRLabel13.Text = "Account to be debited"

            ' TRLabel16 gets the currency-charge caption, which each branch words differently:
            ' "Charge in Curr" here, "Addebito in val." in the fallback.
            .TRLabel16.Text = "Charge in Curr"
            .TRLabel2.Text = "Project"
            .TRLabel20.Text = "Account funds transfer"
            .TRLabel21.Text = "Transfer to project"
            .TRLabel22.Text = "Branch"

            .TRLabel24.Text = "Field"
            .TRLabel27.Text = "BADGE"
            .TRLabel3.Text = "Gross charged"
            ' TRLabel4 and TRLabel5 get the same caption in every branch, for example "Expend. in
            ' Italy" here and "Spese in Italia" in the fallback.
            .TRLabel4.Text = "Expend. in Italy"
            .TRLabel5.Text = "Expend. in Italy"
            .TRLabel6.Text = "Description"
            .TRLabel7.Text = "€ net sent"
            .TRLabel8.Text = "Currency"
            ' TRLabel9 reads "Change in €" here and is one more € caption that depends on the file
            ' encoding.
            .TRLabel9.Text = "Change in €"

            ' ViewCommand5 and ViewCommand6 are the two command captions of the views area; only
            ' their text changes, not what they do.
            .ViewCommand5.Text = "View"
            .ViewCommand6.Text = "Records"
            ' ViewRB1 to ViewRB8 are the radio captions of the views tab. Their order here follows
            ' the control numbers, not the position of the controls on screen.
            .ViewRB1.Text = "Transfers to Field"
            .ViewRB2.Text = "Exchange"
            .ViewRB3.Text = "Installments"
            .ViewRB4.Text = "Compensations"

            .ViewRB5.Text = "Loans between Projects"
            .ViewRB6.Text = "Transfers Received"
            .ViewRB7.Text = "Loan to HQ"
            .ViewRB8.Text = "Transfers to NGO"

            End With
            ' The match is exact. Under the default Option Compare Binary, "es" or "ES " with a
            ' trailing space does not equal "ES", so such a value runs the Italian fallback
            ' instead.
            Case "ES"

            ' Each branch opens its own With on the same form; the expression is evaluated again
            ' here, but it names the same target as the EN block.
            With I_PD_Fondi

            ' The Spanish captions start here. The line order and control set match the EN block,
            ' so lines can be compared one to one.
            .ACVLabel1.Text = "Fecha"
            .ACVLabel10.Text = "Rama Adm."
            .ACVLabel14.Text = "La cuenta de adeudo"
            .ACVLabel15.Text = "Número de transacción"
            .ACVLabel18.Text = "Gastos €"
            .ACVLabel2.Text = "Proyecto"
            .ACVLabel20.Text = "Recibida bruto"
            .ACVLabel21.Text = "Compra de divisas"
            .ACVLabel22.Text = "Rama Principal"
            .ACVLabel23.Text = "Moneda"
            .ACVLabel24.Text = "Cuenta de los gastos"
            .ACVLabel25.Text = "Cuenta C/partida"
            .ACVLabel26.Text = "Número de transacción"
            .ACVLabel27.Text = "BADGE"
            .ACVLabel3.Text = "€ netos"
            ' ACVLabel6 reads "Importe en euros" here, spelling the currency out rather than using
            ' the € sign as the other branches do.
            .ACVLabel6.Text = "Importe en euros"

            .Button1.Text = "Sitgen"
            .Button25.Text = "Sitgen"
            .Button3.Text = "Cuentas de Filial"
            .Button4.Text = "Escrituração"
            .Button5.Text = "Sitgen"
            ' Button6 in ES writes "TABS" in capitals, and PO and FR do the same, while EN and the
            ' fallback write "Tabs".
            .Button6.Text = "Habilitar TABS"

            .CheckT.Text = "Verificar"
            ' "Selecione" is the prompt for all three combos in this branch; keep it the same
            ' across CNGCCombo4, TCOMCombo4 and TCOMCombo7.
            .CNGCCombo4.Text = "Selecione"
            .CNGCDescrizione.Text = "Cambio de moneda"

            .CNGCFrame5.Text = "Cambiar"
            .CNGCFrame7.Text = "Moneda recibida"

            .CNGCLabel1.Text = "Fecha"
            .CNGCLabel10.Text = "Oficina cargado"
            .CNGCLabel11.Text = "Oficina cargado"
            .CNGCLabel12.Text = "T. de cambio"

            .CNGCLabel13.Text = "Conta"
            .CNGCLabel14.Text = "Débito para"
            .CNGCLabel16.Text = "Projeto"

            .CNGCLabel17.Text = "Neta recibida"
            .CNGCLabel18.Text = "Gasto local"
            .CNGCLabel19.Text = "T. de cambio"

            .CNGCLabel2.Text = "Projeto"
            .CNGCLabel20.Text = "Recebido"
            .CNGCLabel21.Text = "Troca de moeda"

            ' " Filial" starts with a space that is part of the literal and shows on screen. The
            ' same literal is used for CNGCLabel3, IDLLabel22, TCOMLabel22 and TCOMLabel3 in this
            ' branch.
            .CNGCLabel22.Text = " Filial"
            .CNGCLabel23.Text = "Moeda"
            .CNGCLabel24.Text = "Gasto"

            .CNGCLabel25.Text = "Crédito para"
            ' "Rkd Nº." uses the º character, which, like the € sign, depends on the file being
            ' read in its saved encoding.
            .CNGCLabel26.Text = "Rkd Nº."
            .CNGCLabel3.Text = " Filial"

            .CNGCLabel30.Text = "Diferença Cambio"
            .CNGCLabel31.Text = "Diferencia"
            ' CNGCLabel32 reads "InfoEuro F10" in this branch, while TCOMLabel32 and TONGLabel32
            ' in the same branch read "InforEuro".
            .CNGCLabel32.Text = "InfoEuro F10"

            .CNGCLabel4.Text = "Moeda"
            .CNGCLabel5.Text = "Descripción"
            .CNGCLabel6.Text = "Valor em moeda"
            .CNGCLabel7.Text = "Utilice InfoEuro/TCO"
            .CNGCLabel8.Text = "Valor Contra en € F10 - F11"
            .CNGCLabel9.Text = "Valor Contra LiFo en €"

            ' The Fhq captions of this branch follow the EN layout: FhqLabel1 is the date,
            ' FhqLabel15 the report date, and FhqLabel14 and FhqLabel22 carry different texts.
            .FhqLabel1.Text = "Fecha"
            .FhqLabel11.Text = "Registro N."
            .FhqLabel13.Text = "Conta"
            .FhqLabel14.Text = "Filial cobrada"
            .FhqLabel15.Text = "Fecha del informe"

            .FhqLabel18.Text = "Moeda"
            .FhqLabel19.Text = "Tarifa"
            .FhqLabel2.Text = "Projeto"

            .FhqLabel20.Text = "Conta para transferências"
            .FhqLabel21.Text = "Recebendo Préstamo para filial"
            .FhqLabel22.Text = "Rama cobrado"

            .FhqLabel3.Text = "Descripción"

            .FhqLabel4.Text = "Valor Bruto"
            .FhqLabel7.Text = "€ netos"

            .FPLabel1.Text = "Proyecto"
            .FPLabel11.Text = "Descripción"
            .FPLabel2.Text = "Fecha"

            .FPLabel21.Text = "Contrato Donantes"
            .FPLabel22.Text = "Rama Principal"
            .FPLabel23.Text = "Rama"
            .FPLabel3.Text = "Moneda"
            .FPLabel4.Text = "Débito"
            .FPLabel5.Text = "Donante"
            .FPLabel6.Text = "Total del proyecto"

            .FPLabel8.Text = "Haber"
            ' FRLLabel1 reads "Informe Fecha" while FhqLabel15, IPR_Label15 and the other
            ' report-date captions in this branch read "Fecha del informe"; each is its own
            ' literal.
            .FRLLabel1.Text = "Informe Fecha"
            .FRLLabel11.Text = "Número de transacción"
            .FRLLabel12.Text = "Cuenta de los gastos"
            .FRLLabel13.Text = "Cuenta C/partida"

            .FRLLabel14.Text = "Deu/Acreedore"
            .FRLLabel18.Text = "Moneda"
            .FRLLabel19.Text = "Tasa calculada"
            .FRLLabel2.Text = "Proyecto"

            .FRLLabel20.Text = "Cuenta Transferencias de fondos"
            .FRLLabel21.Text = "Transferencias de divisas"
            .FRLLabel22.Text = "Rama Principal"

            .FRLLabel24.Text = "Rama Adm."
            .FRLLabel3.Text = "Uso InforEuro"
            ' FRLLabel30 and TONGLabel30 share "Diferencia de cambio" in ES; CNGCLabel30 and
            ' TCOMLabel30 use a different wording.
            .FRLLabel30.Text = "Diferencia de cambio"
            .FRLLabel31.Text = "Dif. Câmbios InforEuro"
            .FRLLabel32.Text = "Val. InforEuro"

            .FRLLabel4.Text = "Recibida bruto"
            .FRLLabel5.Text = "Descripción"
            .FRLLabel6.Text = "Gastos Locales"
            .FRLLabel7.Text = "€ neto enviado"
            .FRLLabel8.Text = "Neta recibida"
            .FRLLabel9.Text = "Fecha de Contabilidad"

            ' The ES ID group keeps IDLabel11 and IDLabel4 equal, as the other branches do.
            .IDLabel1.Text = "Fecha"
            .IDLabel11.Text = "Número de transacción"
            .IDLabel13.Text = "Cuenta C/partida"

            .IDLabel18.Text = "Moneda"
            .IDLabel19.Text = "Tarifa"
            .IDLabel2.Text = "Proyecto"

            .IDLabel21.Text = "Cobrado Donantes"
            .IDLabel22.Text = "Rama Principal"
            .IDLabel24.Text = "Rama Adm."

            .IDLabel3.Text = "Cuota recibido"
            .IDLabel4.Text = "Número de transacción"
            .IDLabel5.Text = "Donante"

            .IDLabel7.Text = "€ cobrado"
            .IDLabel8.Text = "Neta recibida"
            .IDLabel9.Text = "Descripción"

            ' The ES IDL group keeps IDLLabel11 and IDLLabel4 equal; IDLLabel22 uses the
            ' space-prefixed " Filial".
            .IDLLabel1.Text = "Fecha"
            .IDLLabel11.Text = "Registro N."
            .IDLLabel13.Text = "A la cuenta."

            .IDLLabel19.Text = "Tarifa"
            .IDLLabel2.Text = "Projeto"
            .IDLLabel21.Text = "Efectivo del donante local"

            .IDLLabel22.Text = " Filial"
            .IDLLabel3.Text = "Conta a Pagar v/Doador"
            .IDLLabel4.Text = "Registro N."

            .IDLLabel5.Text = "Filial cobrada"
            .IDLLabel6.Text = "Donante"
            .IDLLabel7.Text = "Moeda"

            .IDLLabel8.Text = "Quantia"
            .IDLLabel9.Text = "Descripción"
            .IDLLabel99.Text = "Valor €"

            ' In ES the IPR_ captions match the THqHq captions further down line for line, as they
            ' do in EN.
            .IPR_Label1.Text = "Fecha"
            .IPR_Label10.Text = "Recebido"
            .IPR_Label11.Text = "Registro N."
            .IPR_Label12.Text = "Gastos"
            .IPR_Label13.Text = "Da conta"
            .IPR_Label14.Text = "Filial cobrada"
            .IPR_Label15.Text = "Fecha del informe"

            .IPR_Label18.Text = "Moeda"
            .IPR_Label19.Text = "Tarifa"
            .IPR_Label2.Text = "Projeto"
            .IPR_Label20.Text = "Conta para transferências"
            .IPR_Label21.Text = "Transferências enviadas entre Ramas"

            .IPR_Label22.Text = "Rama cobrado"
            .IPR_Label3.Text = "Descripción"
            .IPR_Label4.Text = "Valor Bruto"
            .IPR_Label6.Text = "Gastos Locales"

            .IPR_Label7.Text = "€ netos"
            .IPR_Label8.Text = "Valor líquido"
            ' Label21 reads "Doble entrada" in ES; PO, FR and the fallback give their own forms of
            ' the same caption.
            .Label21.Text = "Doble entrada"

            .Label24.Text = "Movimientos de fondos de proyectos"
            .Label25.Text = "Préstamos Entre Pr."
            .Label26.Text = "Fundos transferidos para Hq"

            .Label27.Text = "Fundos Desp. Em moeda estrangeira"
            .Label28.Text = "Fundos alocados para projetos"
            .Label29.Text = "La"

            .Label30.Text = "Moneda"
            .Label31.Text = "Rama Adm"
            .Label32.Text = "Equilibra dinheiro do doador"
            .Label33.Text = "Transferências"
            .Label34.Text = "Moedas disponíveis"

            .Label35.Text = "Reembolso para ONG"
            .Label36.Text = "Transferências para filial"
            ' Label37 reads "Cadena" here; it is the ES counterpart of "String" in the EN block.
            .Label37.Text = "Cadena"
            .Label38.Text = "Rama"

            .Label39.Text = "Proyecto"
            .Label40.Text = "Importe"
            .Label41.Text = "Último Número de inscripción."
            .Label42.Text = "Desde"

            .Label43.Text = "Saldos"

            ' The ES caption uses an ordinary space after the colon and accented letters. Only the
            ' FR branch inserts ChrW(160) at this point.
            .RadioButton1.Text = "Ver: Dígito B.Artículos"
            .RadioButton2.Text = "Sólo B. Elementos Proyecto A---->Z"
            .RadioButton3.Text = "Limpiar Filtros"

            ' The ES tab headers vary widely in length, for example TabPage20 "Cambio de
            ' moneda/préstamo Proyecto"; header width follows that text.
            .TabPage1.Text = "Préstamos a Proyectos"
            .TabPage14.Text = "Assinatura do Projeto"
            .TabPage15.Text = "Efectivo de la sede del donante"
            .TabPage16.Text = "Colección Donante país"
            .TabPage17.Text = "Compra de divisas en Sede"
            .TabPage18.Text = "Traslados desde las Oficinas"
            .TabPage19.Text = "Transferências recebidas"
            .TabPage2.Text = "Fondos recibidos en la sede"
            .TabPage20.Text = "Cambio de moneda/préstamo Proyecto"
            .TabPage21.Text = "Reembolso para ONG"
            .TabPage22.Text = "Enviar fondos a la sede"
            .TabPage23.Text = "Compensaciones"
            .TabPage25.Text = "Préstamos entre Sucursales"
            .TabPage3.Text = "Vistas"

            ' The three combos in ES share "Selecione", matching CNGCCombo4 above.
            .TCOMCombo4.Text = "Selecione"
            .TCOMCombo7.Text = "Selecione"
            .TCOMDescrizione.Text = "Compensations between projects"
            .TCOMFrame5.Text = "Cambiar"
            .TCOMFrame7.Text = "Moneda recibida"

            .TCOMLabel1.Text = "Fecha"
            .TCOMLabel10.Text = "Oficina cargado"
            .TCOMLabel11.Text = "Oficina cargado"
            .TCOMLabel12.Text = "T. de cambio"
            .TCOMLabel13.Text = "Conta"
            .TCOMLabel14.Text = "Débito para"
            .TCOMLabel16.Text = "Projeto"

            .TCOMLabel17.Text = "Neto recibido"
            .TCOMLabel18.Text = "Gasto local"
            .TCOMLabel19.Text = "T. de cambio"
            .TCOMLabel2.Text = "Projeto"
            .TCOMLabel20.Text = "Recebido"
            .TCOMLabel21.Text = "Compensaciones"
            ' TCOMLabel22 and TCOMLabel3 repeat the space-prefixed " Filial" from the CNGC group,
            ' so the two groups line up on screen in this branch.
            .TCOMLabel22.Text = " Filial"
            .TCOMLabel23.Text = "Moeda"
            .TCOMLabel24.Text = "Gasto"
            .TCOMLabel25.Text = "Crédito para"
            .TCOMLabel26.Text = "Rkd Nº."
            .TCOMLabel3.Text = " Filial"
            .TCOMLabel30.Text = "Diferença Cambio"
            .TCOMLabel31.Text = "Diferencia"
            .TCOMLabel32.Text = "InforEuro"
            .TCOMLabel4.Text = "Moeda"
            .TCOMLabel5.Text = "Descripción"
            .TCOMLabel6.Text = "Valor em moeda"
            .TCOMLabel7.Text = "Utilize o InfoEuro"
            .TCOMLabel8.Text = "Contravalor en €"
            .TCOMLabel9.Text = "Valor Contra LiFo en €"

            ' The ES THqHq group matches the ES IPR_ group, with THqHqLabel9 as the extra "BADGE"
            ' line.
            .THqHqLabel1.Text = "Fecha"
            .THqHqLabel10.Text = "Recebido"

            .THqHqLabel11.Text = "Registro N."
            .THqHqLabel12.Text = "Gastos"
            .THqHqLabel13.Text = "Da conta"
            .THqHqLabel14.Text = "Filial cobrada"
            .THqHqLabel15.Text = "Fecha del informe"

            .THqHqLabel18.Text = "Moeda"
            .THqHqLabel19.Text = "Tarifa"
            .THqHqLabel2.Text = "Projeto"
            .THqHqLabel20.Text = "Conta para transferências"
            .THqHqLabel21.Text = "Transferências enviadas entre Ramas"
            .THqHqLabel22.Text = "Rama cobrado"

            .THqHqLabel3.Text = "Descripción"
            .THqHqLabel4.Text = "Valor Bruto"
            .THqHqLabel6.Text = "Gastos Locales"
            .THqHqLabel7.Text = "€ netos"
            .THqHqLabel8.Text = "Valor líquido"
            .THqHqLabel9.Text = "BADGE"
            ' In ES the TLHQ group follows THqHq, with its own texts at label 21 and label 6.
            .TLHQLabel1.Text = "Fecha"
            .TLHQLabel10.Text = "Recebido"

            .TLHQLabel11.Text = "Registro N."
            .TLHQLabel12.Text = "Gastos"
            .TLHQLabel13.Text = "Da conta"
            .TLHQLabel14.Text = "Filial cobrada"
            .TLHQLabel15.Text = "Fecha del informe"

            .TLHQLabel18.Text = "Moeda"
            .TLHQLabel19.Text = "Tarifa"

            .TLHQLabel2.Text = "Projeto"

            .TLHQLabel20.Text = "Conta para transferências"
            .TLHQLabel21.Text = "Préstamo enviado para agência"
            .TLHQLabel22.Text = "Rama cobrado"

            .TLHQLabel3.Text = "Descripción"

            .TLHQLabel4.Text = "Valor Bruto"
            .TLHQLabel6.Text = "Gastos"

            .TLHQLabel7.Text = "€ netos"
            .TLHQLabel8.Text = "Valor líquido"

            ' TONGFrame5 and TONGFrame7 read "Pago" and "Ingresos" in ES.
            .TONGFrame5.Text = "Pago"
            .TONGFrame7.Text = "Ingresos"

            .TONGLabel1.Text = "Fecha"
            .TONGLabel10.Text = "Rama"
            .TONGLabel11.Text = "Rama"
            .TONGLabel12.Text = "T. de cambio"

            .TONGLabel14.Text = "Cuenta de débito"
            .TONGLabel15.Text = "Valor Contra LiFo en €"
            .TONGLabel16.Text = "Proyecto"

            .TONGLabel17.Text = "Neta recibida"
            .TONGLabel18.Text = "Gastos Local"
            .TONGLabel19.Text = "Tasa cambio"

            .TONGLabel2.Text = "Proyecto"
            .TONGLabel20.Text = "Cobrado"
            .TONGLabel21.Text = "Reembolso para Ong exp avançado."

            .TONGLabel22.Text = "Rama"
            .TONGLabel23.Text = "Moneda"
            .TONGLabel24.Text = "Gastos Local"
            .TONGLabel25.Text = "Crédito por Ingreso"
            .TONGLabel26.Text = "Rkd Nº."
            .TONGLabel27.Text = "Donante"
            .TONGLabel3.Text = "Rama"

            .TONGLabel30.Text = "Diferencia de cambio"
            .TONGLabel31.Text = "Diferencia C."
            .TONGLabel32.Text = "InforEuro"

            .TONGLabel4.Text = "Moneda"
            .TONGLabel6.Text = "Monto en moneda"
            .TONGLabel7.Text = "Uso InforEuro"
            .TONGLabel8.Text = "Valor"
            .TONGLabel9.Text = "Descripción"
            .TRFrame1.Text = "Euro"
            ' The ES TR group keeps TRLabel4 and TRLabel5 equal at "Gastos en Italia".
            .TRLabel1.Text = "Fecha"
            .TRLabel10.Text = "Enviado neto"
            .TRLabel11.Text = "Número de transacción"
            .TRLabel12.Text = "Cuenta de gastos"
            .TRLabel13.Text = "La cuenta de adeudo"

            .TRLabel16.Text = "Recargo en divisa"
            .TRLabel2.Text = "Proyecto"
            .TRLabel20.Text = "Cuenta Transferencias de fondos"
            .TRLabel21.Text = "Transferir para projeto"
            .TRLabel22.Text = "Rama Principal"

            .TRLabel24.Text = "Rama Adm."
            .TRLabel27.Text = "BADGE"
            .TRLabel3.Text = "Bruto cargado"
            .TRLabel4.Text = "Gastos en Italia"
            .TRLabel5.Text = "Gastos en Italia"
            .TRLabel6.Text = "Descripción"
            .TRLabel7.Text = "€ neto enviado"
            .TRLabel8.Text = "Moneda"
            .TRLabel9.Text = "Cambio en €"
            ' The ES view captions end the branch; End With below closes the form reference for
            ' this case.
            .ViewCommand5.Text = "Viendo"

            .ViewCommand6.Text = "Registros"
            .ViewRB1.Text = "Transferências para campo"
            .ViewRB2.Text = "Cambio"
            .ViewRB3.Text = "Tarifa"
            .ViewRB4.Text = "Compensações"

            .ViewRB5.Text = "Préstamos entre Projetos"
            .ViewRB6.Text = "Transferências recebidas"
            .ViewRB7.Text = "Préstamo para sede"
            .ViewRB8.Text = "Transferências para ONG"

            End With
            ' Portuguese is selected by "PO". A client holding any other code for Portuguese gets
            ' the Italian captions.
            Case "PO"

            ' The PO block opens its own With on the same form, as the ES block does.
            With I_PD_Fondi

            ' The Portuguese captions start here, in the same control order as the EN block.
            .ACVLabel1.Text = "Data"
            .ACVLabel10.Text = "Filial debitado"
            .ACVLabel14.Text = "Conta a ser debitada"
            .ACVLabel15.Text = "Transação Não"
            .ACVLabel18.Text = "Despesas €"
            .ACVLabel2.Text = "Projeto"
            .ACVLabel20.Text = "Bruta recebida"
            .ACVLabel21.Text = "Compra de moeda"
            .ACVLabel22.Text = "Filial Comp."
            .ACVLabel23.Text = "Moeda"
            .ACVLabel24.Text = "Conta de despesas"
            .ACVLabel25.Text = "Conta a ser creditada"
            .ACVLabel26.Text = "Transação Não"
            .ACVLabel27.Text = "BADGE"
            .ACVLabel3.Text = "€ Net"
            .ACVLabel6.Text = "Montante em €"

            .Button1.Text = "Sitgen"
            .Button25.Text = "Sitgen"
            .Button3.Text = "Contas de Locais"
            .Button4.Text = "Teneduría de libros"
            .Button5.Text = "Sitgen"
            .Button6.Text = "Habilitar TABS"

            .CheckT.Text = "Controlar"
            ' "Seleccionar" is the prompt for all three combos in this branch.
            .CNGCCombo4.Text = "Seleccionar"
            .CNGCDescrizione.Text = "Cambio de moneda"

            .CNGCFrame5.Text = "Cambiar"
            .CNGCFrame7.Text = "Moeda recebida"

            .CNGCLabel1.Text = "Data"
            .CNGCLabel10.Text = "Filial debitado"
            .CNGCLabel11.Text = "Filial debitado"
            .CNGCLabel12.Text = "Taxa de câmbio"

            ' CNGCLabel13 and TCOMLabel13 both read "Cuenta" in this branch.
            .CNGCLabel13.Text = "Cuenta"
            .CNGCLabel14.Text = "Débito a"
            .CNGCLabel16.Text = "Proyecto"

            .CNGCLabel17.Text = "Líquido recebido"
            .CNGCLabel18.Text = "Despesas Locais"
            .CNGCLabel19.Text = "Taxa de câmbio"

            .CNGCLabel2.Text = "Proyecto"
            .CNGCLabel20.Text = "Recibió"
            .CNGCLabel21.Text = "Cambio de moneda"

            .CNGCLabel22.Text = "Rama"
            .CNGCLabel23.Text = "Divisa"
            .CNGCLabel24.Text = "Despesa"

            .CNGCLabel25.Text = "Crédito a"
            .CNGCLabel26.Text = "Rkd Nr."
            .CNGCLabel3.Text = "Rama"

            .CNGCLabel30.Text = "Diferencia Cambio"
            .CNGCLabel31.Text = "Diferença"
            .CNGCLabel32.Text = "InfoEuro F10"

            .CNGCLabel4.Text = "Divisa"
            .CNGCLabel5.Text = "Descrição"
            .CNGCLabel6.Text = "Cantidad en moneda"
            .CNGCLabel7.Text = "Utilize o InforEuro/TCO"
            .CNGCLabel8.Text = "Contra Valor em € F10 - F11"
            .CNGCLabel9.Text = "Contra Valor LiFo em €"

            ' In PO, FhqLabel14, FhqLabel22, IPR_Label14, IPR_Label22, THqHqLabel14, THqHqLabel22,
            ' TLHQLabel14, TLHQLabel22 and IDLLabel5 all read "Oficina cargada".
            .FhqLabel1.Text = "Data"
            .FhqLabel11.Text = "Registro Nr."
            .FhqLabel13.Text = "Cuenta"
            .FhqLabel14.Text = "Oficina cargada"
            .FhqLabel15.Text = "Data do relatório"

            .FhqLabel18.Text = "Divisa"
            .FhqLabel19.Text = "Taxa"
            .FhqLabel2.Text = "Proyecto"

            .FhqLabel20.Text = "Cuenta para Transferencias"
            .FhqLabel21.Text = "Recibir préstamo a Rama"
            .FhqLabel22.Text = "Oficina cargada"

            .FhqLabel3.Text = "Descrição"

            .FhqLabel4.Text = "Cantidad bruta"
            .FhqLabel7.Text = "€ Net"

            .FPLabel1.Text = "Projeto"
            .FPLabel11.Text = "Descrição"
            .FPLabel2.Text = "Data"

            .FPLabel21.Text = "Contrato Doador"
            .FPLabel22.Text = "Filial Comp."
            .FPLabel23.Text = "Filial"
            .FPLabel3.Text = "Moeda"
            .FPLabel4.Text = "Débito"
            .FPLabel5.Text = "Doador"
            .FPLabel6.Text = "Total do projeto"

            ' FPLabel8 is the credit half of the FPLabel4 and FPLabel8 pair; in PO, FPLabel4 reads
            ' "Débito".
            .FPLabel8.Text = "Have"
            .FRLLabel1.Text = "Data do relatório"
            .FRLLabel11.Text = "Transação Não"
            .FRLLabel12.Text = "Conta de despesas"
            .FRLLabel13.Text = "Conta a ser creditada"

            ' FRLLabel14 reads "Cre/Devedores" here, while EN reads "Deb/Creditor" and the
            ' fallback "Contatto".
            .FRLLabel14.Text = "Cre/Devedores"
            .FRLLabel18.Text = "Moeda"
            .FRLLabel19.Text = "Taxa de câmbio calculada"
            .FRLLabel2.Text = "Projeto"

            .FRLLabel20.Text = "Cuenta  Transferências de fundos"
            .FRLLabel21.Text = "Transferências de divisas"
            .FRLLabel22.Text = "Filial Comp."

            .FRLLabel24.Text = "Filial debitado"
            .FRLLabel3.Text = "Use InforEuro"
            .FRLLabel30.Text = "Diferença de câmbio"
            .FRLLabel31.Text = "Diferença de câmbio InforEuro"
            .FRLLabel32.Text = "Val. InforEuro"

            .FRLLabel4.Text = "Bruta recebida"
            .FRLLabel5.Text = "Descrição"
            .FRLLabel6.Text = "Despesas Local"
            .FRLLabel7.Text = "€ net enviado"
            .FRLLabel8.Text = "Líquido recebido"
            .FRLLabel9.Text = "Data de Contabilidade"

            .IDLabel1.Text = "Data"
            .IDLabel11.Text = "Transação Não"
            .IDLabel13.Text = "Conta a ser creditada"

            .IDLabel18.Text = "Moeda"
            .IDLabel19.Text = "Taxa"
            .IDLabel2.Text = "Projeto"

            .IDLabel21.Text = "Doador - sacado"
            .IDLabel22.Text = "Filial Comp."
            .IDLabel24.Text = "Filial debitado"

            .IDLabel3.Text = "Recebidos"
            .IDLabel4.Text = "Transação Não"
            .IDLabel5.Text = "Doador"

            .IDLabel7.Text = "€ descontou"
            .IDLabel8.Text = "Líquido recebido"
            .IDLabel9.Text = "Descrição"

            .IDLLabel1.Text = "Data"
            .IDLLabel11.Text = "Registro Nr."
            .IDLLabel13.Text = "Para conta."

            .IDLLabel19.Text = "Tarifa"
            .IDLLabel2.Text = "Proyecto"
            .IDLLabel21.Text = "Dinheiro do doador local"

            .IDLLabel22.Text = "Rama"
            .IDLLabel3.Text = "Cuenta por pagar v/Donante"
            .IDLLabel4.Text = "Registro Nr."

            .IDLLabel5.Text = "Oficina cargada"
            .IDLLabel6.Text = "Doador"
            .IDLLabel7.Text = "Divisa"

            .IDLLabel8.Text = "Cantidad"
            .IDLLabel9.Text = "Descrição"
            .IDLLabel99.Text = "Valor em €"

            ' In PO the IPR_ and THqHq captions again match line for line.
            .IPR_Label1.Text = "Data"
            .IPR_Label10.Text = "Recibió"
            .IPR_Label11.Text = "Registro Nr."
            .IPR_Label12.Text = "Despesas"
            .IPR_Label13.Text = "Da conta"
            .IPR_Label14.Text = "Oficina cargada"
            .IPR_Label15.Text = "Data do relatório"

            .IPR_Label18.Text = "Divisa"
            .IPR_Label19.Text = "Taxa"
            .IPR_Label2.Text = "Proyecto"
            .IPR_Label20.Text = "Cuenta para Transferencias"
            .IPR_Label21.Text = "Transferencias enviadas entre oficinas"

            .IPR_Label22.Text = "Oficina cargada"
            .IPR_Label3.Text = "Descrição"
            .IPR_Label4.Text = "Cantidad bruta"
            .IPR_Label6.Text = "Despesas Locais"

            .IPR_Label7.Text = "€ Net"
            .IPR_Label8.Text = "Importe neto"
            .Label21.Text = "Entrada dupla"

            .Label24.Text = "Movimentos de Fundos de Projetos"
            .Label25.Text = "Préstamos entre pr."
            .Label26.Text = "Fondos transferidos a la sede"

            .Label27.Text = "Fondos Disp. En moneda extranjera"
            .Label28.Text = "Fondos asignados a proyectos"
            .Label29.Text = "A"

            .Label30.Text = "Moeda"
            .Label31.Text = "Filial debitado"
            .Label32.Text = "Saldos Efectivo del donante"
            .Label33.Text = "Transferencias"
            .Label34.Text = "Monedas disponibles"

            .Label35.Text = "Reembolsar a la ONG"
            .Label36.Text = "Transferencias a Rama"
            ' Label37 reads "Corda" in PO.
            .Label37.Text = "Corda"
            .Label38.Text = "Filial"

            .Label39.Text = "Projeto"
            .Label40.Text = "Valor"
            .Label41.Text = "Último Número Reg."
            .Label42.Text = "De"
            .Label43.Text = "Saldos"

            ' The PO radio caption uses an ordinary space after the colon, like EN, ES and the
            ' fallback.
            .RadioButton1.Text = "Visualizar: Dígito B.Itens"
            .RadioButton2.Text = "Somente B.Items Projeto A---->Z"
            .RadioButton3.Text = "Limpar filtros"

            ' PO tab headers, like the others, are plain literals; TabPage20 here is one of the
            ' longest headers in the routine.
            .TabPage1.Text = "Préstamo para Projetos"
            .TabPage14.Text = "Suscripción de proyecto"
            .TabPage15.Text = "Dinheiro da sede do doador"
            .TabPage16.Text = "Coleção Doador Local"
            .TabPage17.Text = "Compra de moeda no Sede"
            .TabPage18.Text = "Transferências dos Filials"
            .TabPage19.Text = "Transferencias recibidas"
            .TabPage2.Text = "Fundos recebidos na sede"
            .TabPage20.Text = "Mudança de Moeda/Empréstimo Projetos"
            .TabPage21.Text = "Reembolso a ONG"
            .TabPage22.Text = "Envie fundos para a sede"
            .TabPage23.Text = "Compensações"
            .TabPage25.Text = "Préstamo entre filiais"
            .TabPage3.Text = "Visualizações"

            .TCOMCombo4.Text = "Seleccionar"
            .TCOMCombo7.Text = "Seleccionar"
            .TCOMDescrizione.Text = "Compensations between projects"
            .TCOMFrame5.Text = "Cambiar"
            .TCOMFrame7.Text = "Moeda recebida"

            .TCOMLabel1.Text = "Data"
            .TCOMLabel10.Text = "Filial debitado"
            .TCOMLabel11.Text = "Filial debitado"
            .TCOMLabel12.Text = "Taxa de câmbio"
            .TCOMLabel13.Text = "Cuenta"
            .TCOMLabel14.Text = "Débito a"
            .TCOMLabel16.Text = "Proyecto"

            .TCOMLabel17.Text = "Líquido recebido"
            .TCOMLabel18.Text = "Despesas Locais"
            .TCOMLabel19.Text = "Taxa de câmbio"

            .TCOMLabel2.Text = "Proyecto"
            .TCOMLabel20.Text = "Recibió"
            .TCOMLabel21.Text = "Compensações"

            .TCOMLabel22.Text = "Rama"
            .TCOMLabel23.Text = "Divisa"
            .TCOMLabel24.Text = "Despesa"

            .TCOMLabel25.Text = "Crédito a"
            .TCOMLabel26.Text = "Rkd Nr."
            .TCOMLabel3.Text = "Rama"

            .TCOMLabel30.Text = "Diferencia Cambio"
            .TCOMLabel31.Text = "Diferença"
            .TCOMLabel32.Text = "InforEuro"

            .TCOMLabel4.Text = "Divisa"
            .TCOMLabel5.Text = "Descrição"
            .TCOMLabel6.Text = "Cantidad en moneda"
            .TCOMLabel7.Text = "Utilice InfoEuro"
            .TCOMLabel8.Text = "Contra Valor em €"
            .TCOMLabel9.Text = "Contra Valor LiFo em €"

            ' PO THqHq captions repeat the IPR_ block above, plus THqHqLabel9.
            .THqHqLabel1.Text = "Data"
            .THqHqLabel10.Text = "Recibió"

            .THqHqLabel11.Text = "Registro Nr."
            .THqHqLabel12.Text = "Despesas"
            .THqHqLabel13.Text = "Da conta"

            .THqHqLabel14.Text = "Oficina cargada"
            .THqHqLabel15.Text = "Data do relatório"

            .THqHqLabel18.Text = "Divisa"
            .THqHqLabel19.Text = "Taxa"
            .THqHqLabel2.Text = "Proyecto"
            .THqHqLabel20.Text = "Cuenta para Transferencias"
            .THqHqLabel21.Text = "Transferencias enviadas entre oficinas"

            .THqHqLabel22.Text = "Oficina cargada"

            .THqHqLabel3.Text = "Descrição"
            .THqHqLabel4.Text = "Cantidad bruta"
            .THqHqLabel6.Text = "Despesas Locais"

            .THqHqLabel7.Text = "€ Net"
            .THqHqLabel8.Text = "Importe neto"
            .THqHqLabel9.Text = "BADGE"
            ' PO TLHQ captions follow THqHq except for labels 21 and 6, which read "Préstamo
            ' enviado a Rama" and "Despesa".
            .TLHQLabel1.Text = "Data"
            .TLHQLabel10.Text = "Recibió"

            .TLHQLabel11.Text = "Registro Nr."
            .TLHQLabel12.Text = "Despesas"
            .TLHQLabel13.Text = "Da conta"

            .TLHQLabel14.Text = "Oficina cargada"
            .TLHQLabel15.Text = "Data do relatório"

            .TLHQLabel18.Text = "Divisa"
            .TLHQLabel19.Text = "Taxa"

            .TLHQLabel2.Text = "Proyecto"

            .TLHQLabel20.Text = "Cuenta para Transferencias"
            .TLHQLabel21.Text = "Préstamo enviado a Rama"

            .TLHQLabel22.Text = "Oficina cargada"

            .TLHQLabel3.Text = "Descrição"
            .TLHQLabel4.Text = "Cantidad bruta"
            .TLHQLabel6.Text = "Despesa"
            .TLHQLabel7.Text = "€ Net"
            .TLHQLabel8.Text = "Importe neto"
            ' TONGFrame5 and TONGFrame7 read "Pago" and "Renda" in PO.
            .TONGFrame5.Text = "Pago"
            .TONGFrame7.Text = "Renda"
            .TONGLabel1.Text = "Data"
            .TONGLabel10.Text = "Filial"
            .TONGLabel11.Text = "Filial"
            .TONGLabel12.Text = "Taxa de câmbio"

            .TONGLabel14.Text = "Débito em conta"
            .TONGLabel15.Text = "Contra Valor LiFo em €"
            .TONGLabel16.Text = "Projeto"

            .TONGLabel17.Text = "Líquido recebido"
            .TONGLabel18.Text = "Despesas Local"
            .TONGLabel19.Text = "Taxa de câmbio"

            .TONGLabel2.Text = "Projeto"
            .TONGLabel20.Text = "Sacado"
            .TONGLabel21.Text = "Reembolso a Ong pago anticipados"

            .TONGLabel22.Text = "Filial"
            .TONGLabel23.Text = "Moeda"
            .TONGLabel24.Text = "Despesas Local"

            .TONGLabel25.Text = "Contabilização de crédito"
            .TONGLabel26.Text = "Rkd Nr."
            .TONGLabel27.Text = "Doador"

            .TONGLabel3.Text = "Filial"
            .TONGLabel30.Text = "Diferença de câmbio"
            .TONGLabel31.Text = "Diferença de c."
            .TONGLabel32.Text = "InforEuro"

            .TONGLabel4.Text = "Moeda"
            .TONGLabel6.Text = "Montante em moeda"
            .TONGLabel7.Text = "Use InforEuro"
            .TONGLabel8.Text = "Valor"
            .TONGLabel9.Text = "Descrição"

            .TRFrame1.Text = "Euro"
            ' The PO TR group keeps TRLabel4 and TRLabel5 equal at "Despesas na Itália".
            .TRLabel1.Text = "Data"
            .TRLabel10.Text = "Net Postado"
            .TRLabel11.Text = "Transação Não"
            .TRLabel12.Text = "Conta de despesa"
            .TRLabel13.Text = "Conta a ser debitada"

            .TRLabel16.Text = "Val de Débito."
            .TRLabel2.Text = "Projeto"
            .TRLabel20.Text = "Cuenta  Transferências de fundos"
            .TRLabel21.Text = "Transferir al proyecto"
            .TRLabel22.Text = "Filial Comp."

            .TRLabel24.Text = "Filial debitado"
            .TRLabel27.Text = "BADGE"
            .TRLabel3.Text = "Cobrado Gross"
            .TRLabel4.Text = "Despesas na Itália"
            .TRLabel5.Text = "Despesas na Itália"
            .TRLabel6.Text = "Descrição"
            .TRLabel7.Text = "€ net enviado"
            .TRLabel8.Text = "Moeda"
            .TRLabel9.Text = "Câmbios em €"
            ' The PO view captions end this branch.
            .ViewCommand5.Text = "Visualizando"

            .ViewCommand6.Text = "Movimentos"
            .ViewRB1.Text = "Transferencias al campo"
            .ViewRB2.Text = "Cambio"
            .ViewRB3.Text = "Cuotas"
            .ViewRB4.Text = "Compensaciones"

            .ViewRB5.Text = "Préstamos entre Proyectos"
            .ViewRB6.Text = "Transferencias recibidas"
            .ViewRB7.Text = "Préstamo a la sede"
            .ViewRB8.Text = "Transferencias a ONG"
            End With
            ' Exactly one Case body runs, and VB never falls from one Case into the next. Ending
            ' the PO block therefore ends the caption work for "PO", and the FR lines below run
            ' only for "FR".
            Case "FR"

            ' The FR block opens its own With on the same form.
            With I_PD_Fondi

            ' FR uses the same literal "Date" as EN for the date captions, so a change to the
            ' English word does not carry over here.
            .ACVLabel1.Text = "Date"
            .ACVLabel10.Text = "Branche Adm"
            .ACVLabel14.Text = "Compte à débiter"
            .ACVLabel15.Text = "Numéro de transaction"
            .ACVLabel18.Text = "Dépenses €"
            .ACVLabel2.Text = "Projet"
            .ACVLabel20.Text = "Brut reçu"
            .ACVLabel21.Text = "Achat devise"
            .ACVLabel22.Text = "Branche Compétence"
            .ACVLabel23.Text = "Devise"
            .ACVLabel24.Text = "Compte de dépenses"
            .ACVLabel25.Text = "Compte à créditer"
            .ACVLabel26.Text = "Numéro de transaction"
            .ACVLabel27.Text = "BADGE"
            .ACVLabel3.Text = "€ net"
            .ACVLabel6.Text = "Montant en €"

            .Button1.Text = "Sitgen"
            .Button25.Text = "Sitgen"
            .Button3.Text = "Comptes de Branche"
            .Button4.Text = "Tenue de livre compte"
            .Button5.Text = "Sitgen"
            .Button6.Text = "Activer les TABS"

            .CheckT.Text = "Vérifier"
            ' "Sélectionner" is the FR prompt for all three combos, matching TCOMCombo4 and
            ' TCOMCombo7 further down.
            .CNGCCombo4.Text = "Sélectionner"
            .CNGCDescrizione.Text = "Changement de devise"

            .CNGCFrame5.Text = "Changement"
            .CNGCFrame7.Text = "Devise reçue"

            .CNGCLabel1.Text = "Date"
            .CNGCLabel10.Text = "Branche débité"
            .CNGCLabel11.Text = "Branche débité"
            .CNGCLabel12.Text = "Taux de change"

            .CNGCLabel13.Text = "Compte"
            .CNGCLabel14.Text = "Débit à"
            .CNGCLabel16.Text = "Projet"

            .CNGCLabel17.Text = "Net reçu"
            .CNGCLabel18.Text = "Dépenses locales"
            .CNGCLabel19.Text = "Taux de change"

            .CNGCLabel2.Text = "Projet"
            .CNGCLabel20.Text = "Reçu"
            .CNGCLabel21.Text = "Échange de devises"

            ' CNGCLabel22 and CNGCLabel3 read "Oficine" in FR, and IDLLabel22, TCOMLabel22 and
            ' TCOMLabel3 use the same literal.
            .CNGCLabel22.Text = "Oficine"
            .CNGCLabel23.Text = "Devise"
            .CNGCLabel24.Text = "Dépense"

            .CNGCLabel25.Text = "Crédit à"
            .CNGCLabel26.Text = "Numéro de série"
            .CNGCLabel3.Text = "Oficine"

            .CNGCLabel30.Text = "Différence Changem."
            .CNGCLabel31.Text = "Différence"
            .CNGCLabel32.Text = "InforEuro F10"

            .CNGCLabel4.Text = "Devise"
            .CNGCLabel5.Text = "Description"
            .CNGCLabel6.Text = "Montant en devise"
            .CNGCLabel7.Text = "Utiliser InforEuro/TCO"
            .CNGCLabel8.Text = "Contre-valeur en € F10 - F11"
            .CNGCLabel9.Text = "Contre-valeur LiFo en €"

            ' The FR Fhq group keeps the EN layout: FhqLabel14 "Champ chargé" and FhqLabel22
            ' "Bureau facturé".
            .FhqLabel1.Text = "Date"
            .FhqLabel11.Text = "Enregistrez Nr."
            .FhqLabel13.Text = "Compte"
            .FhqLabel14.Text = "Champ chargé"
            .FhqLabel15.Text = "Date du compte rendu"

            .FhqLabel18.Text = "Devise"
            .FhqLabel19.Text = "Taux"
            .FhqLabel2.Text = "Projet"

            .FhqLabel20.Text = "Compte pour les transferts"
            .FhqLabel21.Text = "Recevoir un prêt à la succursale"
            .FhqLabel22.Text = "Bureau facturé"

            .FhqLabel3.Text = "Description"

            .FhqLabel4.Text = "Montant brut"
            .FhqLabel7.Text = "€ net"

            .FPLabel1.Text = "Projet"
            .FPLabel11.Text = "Description"
            .FPLabel2.Text = "Date"

            .FPLabel21.Text = "Contrat Donateur"
            .FPLabel22.Text = "Branche Comp."
            .FPLabel23.Text = "Branche"
            .FPLabel3.Text = "Devise"
            .FPLabel4.Text = "Donner"
            .FPLabel5.Text = "Donateur"
            .FPLabel6.Text = "Total du projet"

            .FPLabel8.Text = "Crédit"
            .FRLLabel1.Text = "Date du rapport"
            .FRLLabel11.Text = "Numéro de transaction"
            .FRLLabel12.Text = "Compte de dépenses"
            .FRLLabel13.Text = "Compte à créditer"

            .FRLLabel14.Text = "Déb/Créancier"
            .FRLLabel18.Text = "Devise"

            .FRLLabel19.Text = "Taux de change calculé"

            .FRLLabel2.Text = "Projet"
            .FRLLabel20.Text = "Compte Transfère des fonds"
            .FRLLabel21.Text = "Transferts de devises"
            .FRLLabel22.Text = "Branche Compétence"
            .FRLLabel24.Text = "Branche Adm"

            .FRLLabel3.Text = "Utilisez InforEuro"
            ' An apostrophe inside a double-quoted literal is ordinary text; it starts a VB
            ' comment only outside quotes. A double quote inside a caption would have to be
            ' written twice.
            .FRLLabel30.Text = "L'écart de change"
            .FRLLabel31.Text = "Diff. Changer InforEuro"
            .FRLLabel32.Text = "Val. InforEuro"

            .FRLLabel4.Text = "Brut reçu"
            .FRLLabel5.Text = "Description"
            .FRLLabel6.Text = "Dépenses locales"
            .FRLLabel7.Text = "€ nets envoié"
            .FRLLabel8.Text = "Net reçu"
            .FRLLabel9.Text = "Date de comptabilité"

            ' The FR ID group keeps IDLabel11 and IDLabel4 equal at "Numéro de transaction".
            .IDLabel1.Text = "Date"
            .IDLabel11.Text = "Numéro de transaction"
            .IDLabel13.Text = "Compte à créditer"

            .IDLabel18.Text = "Devise"
            .IDLabel19.Text = "Taux"
            .IDLabel2.Text = "Projet"

            .IDLabel21.Text = "Donateurs Collection de tr"
            .IDLabel22.Text = "Branche Compétence"
            .IDLabel24.Text = "Branche Adm"

            .IDLabel3.Text = "Done reçus"
            .IDLabel4.Text = "Numéro de transaction"
            .IDLabel5.Text = "Donateur"

            .IDLabel7.Text = "€ encaissé"
            .IDLabel8.Text = "Net reçu"
            .IDLabel9.Text = "Description"

            ' The FR IDL group keeps IDLLabel11 and IDLLabel4 equal at "Enregistrez Nr.".
            .IDLLabel1.Text = "Date"
            .IDLLabel11.Text = "Enregistrez Nr."
            .IDLLabel13.Text = "À comptes"

            .IDLLabel19.Text = "Taux"
            .IDLLabel2.Text = "Projet"
            .IDLLabel21.Text = "Argent du donateur local"

            .IDLLabel22.Text = "Oficine"
            .IDLLabel3.Text = "Compte à payer contre le donateur"
            .IDLLabel4.Text = "Enregistrez Nr."

            .IDLLabel5.Text = "Champ chargé"
            .IDLLabel6.Text = "Donateur"
            .IDLLabel7.Text = "Devise"

            .IDLLabel8.Text = "Montant"
            .IDLLabel9.Text = "Description"
            .IDLLabel99.Text = "Valeur en €"

            ' In FR the IPR_ and THqHq captions match line for line, as in the other named
            ' languages.
            .IPR_Label1.Text = "Date"
            .IPR_Label10.Text = "Reçu"
            .IPR_Label11.Text = "Enregistrez Nr."
            .IPR_Label12.Text = "Dépenses"
            .IPR_Label13.Text = "Du compte"
            .IPR_Label14.Text = "Champ chargé"
            .IPR_Label15.Text = "Date du compte rendu"

            .IPR_Label18.Text = "Devise"
            .IPR_Label19.Text = "Taux"
            .IPR_Label2.Text = "Projet"

            .IPR_Label20.Text = "Compte pour les transferts"
            .IPR_Label21.Text = "Transferts envoyés entre bureaux"
            .IPR_Label22.Text = "Bureau facturé"

            .IPR_Label3.Text = "Description"

            .IPR_Label4.Text = "Montant brut"
            .IPR_Label6.Text = "Dépenses locales"
            .IPR_Label7.Text = "€ net"
            .IPR_Label8.Text = "Montant net"
            .Label21.Text = "Double entrée"

            .Label24.Text = "Mouvements des fonds du projet"
            .Label25.Text = "Prêts Entre Pr."
            .Label26.Text = "Fonds transférés au siège"

            .Label27.Text = "Fonds En devise étrangère"
            .Label28.Text = "Fonds alloués aux projets"
            .Label29.Text = "Un"

            .Label30.Text = "Devise"
            .Label31.Text = "Branche Adm"
            .Label32.Text = "Soldes en espèces du donateur"
            .Label33.Text = "Transferts"
            .Label34.Text = "Devises disponibles"

            ' "l'ONG" carries an apostrophe inside the literal, the same case as FRLLabel30 above
            ' and TabPage21 below.
            .Label35.Text = "Remboursement à l'ONG"
            .Label36.Text = "Transferts en succursale"
            .Label37.Text = "Chaîne"
            .Label38.Text = "Branche"

            .Label39.Text = "Projet"
            .Label40.Text = "Montant"
            .Label41.Text = "Dernière Nombre Reg."
            .Label42.Text = "De"

            .Label43.Text = "Soldes"
            ' French puts a space before the colon. ChrW(160) is a no-break space, so the colon
            ' cannot be split from "Vue" or from the text after it if the caption wraps. An
            ' ordinary space here would allow a break at that point.
            .RadioButton1.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"

            .RadioButton2.Text = "Uniquement le projet B.Items A---->Z"
            .RadioButton3.Text = "Effacer les filtres"
            ' The FR tab headers run from TabPage1 down to TabPage3, in the same order as the
            ' other branches.
            .TabPage1.Text = "Prêts aux projets"

            .TabPage14.Text = "Abonnement au projet"
            .TabPage15.Text = "Argent du siège du donateur"
            .TabPage16.Text = "Collecte Donateur Locales"

            .TabPage17.Text = "Achetez devise dans siège"
            .TabPage18.Text = "Transferts de Branche"
            .TabPage19.Text = "Transferts reçus"

            .TabPage2.Text = "Fonds reçus au siège"
            .TabPage20.Text = "Changement de devise/prêt projet"
            .TabPage21.Text = "Remboursement à l'ONG"

            .TabPage22.Text = "Envoyer des fonds au siège"
            .TabPage23.Text = "Compensations"
            .TabPage25.Text = "Prêts entre succursales"

            .TabPage3.Text = "Vues"

            ' Both TCOM combos get "Sélectionner", matching CNGCCombo4 in this branch.
            .TCOMCombo4.Text = "Sélectionner"
            .TCOMCombo7.Text = "Sélectionner"

            .TCOMDescrizione.Text = "Compensations between projects"

            .TCOMFrame5.Text = "Changement"
            .TCOMFrame7.Text = "Devise reçue"

            ' In FR the TCOM captions mirror the CNGC captions, differing at labels 7, 8, 21 and
            ' 32, as in EN.
            .TCOMLabel1.Text = "Date"
            .TCOMLabel10.Text = "Branche débité"
            .TCOMLabel11.Text = "Branche débité"
            .TCOMLabel12.Text = "Taux de change"
            .TCOMLabel13.Text = "Compte"
            .TCOMLabel14.Text = "Débit à"
            .TCOMLabel16.Text = "Projet"

            .TCOMLabel17.Text = "Net Reçu"
            .TCOMLabel18.Text = "Dépenses locales"
            .TCOMLabel19.Text = "Taux de change"
            .TCOMLabel2.Text = "Projet"

            .TCOMLabel20.Text = "Reçu"
            .TCOMLabel21.Text = "Compensations"
            .TCOMLabel22.Text = "Oficine"

            .TCOMLabel23.Text = "Devise"
            .TCOMLabel24.Text = "Dépense"
            .TCOMLabel25.Text = "Crédit à"
            .TCOMLabel26.Text = "Numéro de série"
            .TCOMLabel3.Text = "Oficine"

            .TCOMLabel30.Text = "Différence Changem."
            .TCOMLabel31.Text = "Différence"
            .TCOMLabel32.Text = "InforEuro"
            .TCOMLabel4.Text = "Devise"
            .TCOMLabel5.Text = "Description"
            .TCOMLabel6.Text = "Montant en devise"
            .TCOMLabel7.Text = "Utiliser InforEuro"
            .TCOMLabel8.Text = "Contre-valeur en €"
            .TCOMLabel9.Text = "Contre-valeur LiFo en €"

            ' FR THqHq captions repeat the IPR_ block, plus THqHqLabel9.
            .THqHqLabel1.Text = "Date"
            .THqHqLabel10.Text = "Reçu"
            .THqHqLabel11.Text = "Enregistrez Nr."
            .THqHqLabel12.Text = "Dépenses"
            .THqHqLabel13.Text = "Du compte"
            .THqHqLabel14.Text = "Champ chargé"
            .THqHqLabel15.Text = "Date du compte rendu"
            .THqHqLabel18.Text = "Devise"
            .THqHqLabel19.Text = "Taux"
            .THqHqLabel2.Text = "Projet"

            .THqHqLabel20.Text = "Compte pour les transferts"
            .THqHqLabel21.Text = "Transferts envoyés entre bureaux"
            .THqHqLabel22.Text = "Bureau facturé"

            .THqHqLabel3.Text = "Description"

            .THqHqLabel4.Text = "Montant brut"
            .THqHqLabel6.Text = "Dépenses locales"
            .THqHqLabel7.Text = "€ net"
            .THqHqLabel8.Text = "Montant net"
            .THqHqLabel9.Text = "BADGE"

            ' FR TLHQ captions follow THqHq, except label 21 "Prêt envoyé à la succursale" and
            ' label 6 "Dépense".
            .TLHQLabel1.Text = "Date"
            .TLHQLabel10.Text = "Reçu"
            .TLHQLabel11.Text = "Enregistrez Nr."
            .TLHQLabel12.Text = "Dépenses"
            .TLHQLabel13.Text = "Du compte"
            .TLHQLabel14.Text = "Champ chargé"
            .TLHQLabel15.Text = "Date du compte rendu"
            .TLHQLabel18.Text = "Devise"
            .TLHQLabel19.Text = "Taux"
            .TLHQLabel2.Text = "Projet"

            .TLHQLabel20.Text = "Compte pour les transferts"
            .TLHQLabel21.Text = "Prêt envoyé à la succursale"
            .TLHQLabel22.Text = "Bureau facturé"

            .TLHQLabel3.Text = "Description"

            .TLHQLabel4.Text = "Montant brut"
            .TLHQLabel6.Text = "Dépense"
            .TLHQLabel7.Text = "€ net"
            .TLHQLabel8.Text = "Montant net"
            ' TONGFrame5 and TONGFrame7 read "Paie" and "Revenu" in FR.
            .TONGFrame5.Text = "Paie"
            .TONGFrame7.Text = "Revenu"
            .TONGLabel1.Text = "Date"
            .TONGLabel10.Text = "Branche"
            .TONGLabel11.Text = "Branche"
            .TONGLabel12.Text = "Taux de change"

            .TONGLabel14.Text = "Compte à débiter"
            .TONGLabel15.Text = "Contre-valeur LiFo en €"
            .TONGLabel16.Text = "Projet"

            .TONGLabel17.Text = "Net reçu"
            .TONGLabel18.Text = "Dépenses Loco"
            .TONGLabel19.Text = "Taux de change"
            .TONGLabel2.Text = "Projet"
            .TONGLabel20.Text = "Collection"
            .TONGLabel21.Text = "Remboursement à Ong avancé exp."
            .TONGLabel22.Text = "Branche"
            .TONGLabel23.Text = "Devise"
            .TONGLabel24.Text = "Dépenses Loco"

            .TONGLabel25.Text = "Compte créditant"
            .TONGLabel26.Text = "Numéro de série"

            .TONGLabel27.Text = "Donateur"
            .TONGLabel3.Text = "Branche"
            .TONGLabel30.Text = "L'écart de change"
            .TONGLabel31.Text = "Contrairement C."
            .TONGLabel32.Text = "InforEuro"
            .TONGLabel4.Text = "Devise"
            .TONGLabel6.Text = "Montant en devise"
            .TONGLabel7.Text = "Utilisez InforEuro"
            .TONGLabel8.Text = "Valeur"
            .TONGLabel9.Text = "Description"
            .TRFrame1.Text = "Euro"
            ' The FR TR group keeps TRLabel4 and TRLabel5 equal at "Dépenses en Italie".
            .TRLabel1.Text = "Date"

            .TRLabel10.Text = "Posté net"
            .TRLabel11.Text = "Numéro de transaction"
            .TRLabel12.Text = "Compte de dépenses"
            .TRLabel13.Text = "Compte à débiter"

            .TRLabel16.Text = "Val de débit."
            .TRLabel2.Text = "Projet"
            .TRLabel20.Text = "Compte Transfère des fonds"
            .TRLabel21.Text = "Transfert vers le projet"

            .TRLabel22.Text = "Branche Compétence"
            .TRLabel24.Text = "Branche Adm"
            .TRLabel27.Text = "BADGE"
            .TRLabel3.Text = "Chargée brut"
            .TRLabel4.Text = "Dépenses en Italie"
            .TRLabel5.Text = "Dépenses en Italie"
            .TRLabel6.Text = "Description"
            .TRLabel7.Text = "€ nets envoié"
            .TRLabel8.Text = "Devise"
            .TRLabel9.Text = "Variation €"
            ' The FR view captions end this branch.
            .ViewCommand5.Text = "Regarde"

            .ViewCommand6.Text = "Mouvements"
            .ViewRB1.Text = "Transferts vers le field"
            .ViewRB2.Text = "Échange"
            .ViewRB3.Text = "Versements"
            .ViewRB4.Text = "Rémunérations"

            .ViewRB5.Text = "Prêts entre projets"
            .ViewRB6.Text = "Transferts reçus"
            .ViewRB7.Text = "Prêt au siège"
            .ViewRB8.Text = "Transferts vers des ONG"
            End With
            ' Italian is the fallback. It also runs when the language code is empty or unset,
            ' because such a value matches none of the four cases above.
            Case Else

            ' The fallback opens its own With on the same form; this block also runs for any
            ' language code the four cases above do not match.
            With I_PD_Fondi

            ' The Italian captions start here. Several lines in this block keep English text, so
            ' the fallback screen mixes the two languages.
            .ACVLabel1.Text = "Data"
            .ACVLabel10.Text = "Sede Amministrativa"
            .ACVLabel14.Text = "Conto da addebitare"
            .ACVLabel15.Text = "N° transazione"
            .ACVLabel18.Text = "Spese in €"
            .ACVLabel2.Text = "Progetto"
            .ACVLabel20.Text = "Lordo ricevuto"
            .ACVLabel21.Text = "Acquisto valuta"
            .ACVLabel22.Text = "Sede Competenza"
            .ACVLabel23.Text = "Valuta"
            .ACVLabel24.Text = "Conto delle spese"
            .ACVLabel25.Text = "Conto da accreditare"
            .ACVLabel26.Text = "N° transazione"
            .ACVLabel27.Text = "BADGE"
            .ACVLabel3.Text = "Netto €"
            .ACVLabel6.Text = "Ammontare in €"

            ' Button3 reads "Conti Sedi", Button4 "Contabilità" and Button6 "Abilita Tabs" in the
            ' fallback.
            .Button1.Text = "Sitgen"
            .Button25.Text = "Sitgen"
            .Button3.Text = "Conti Sedi"
            .Button4.Text = "Contabilità"
            .Button5.Text = "Sitgen"
            .Button6.Text = "Abilita Tabs"

            .CheckT.Text = "Check"
            .CNGCCombo4.Text = "Seleziona"
            ' CNGCDescrizione gets the English "Change of currency" here too, so only ES, PO and
            ' FR translate it.
            .CNGCDescrizione.Text = "Change of currency"

            .CNGCFrame5.Text = "Cambio"
            .CNGCFrame7.Text = "Valuta Ricevuta"

            .CNGCLabel1.Text = "Data"
            .CNGCLabel10.Text = "Field"
            .CNGCLabel11.Text = "Field"
            .CNGCLabel12.Text = "Tasso di Cambio"

            .CNGCLabel13.Text = "Conto"
            .CNGCLabel14.Text = "Addeb. A"
            .CNGCLabel16.Text = "Progetto"

            .CNGCLabel17.Text = "Netto Ricevuto"
            .CNGCLabel18.Text = "Oneri Locali"
            .CNGCLabel19.Text = "Tasso di Cambio"

            .CNGCLabel2.Text = "Progetto"
            .CNGCLabel20.Text = "Received"
            .CNGCLabel21.Text = "Cambi Valuta"

            .CNGCLabel22.Text = "Sede"
            .CNGCLabel23.Text = "Valuta"
            .CNGCLabel24.Text = "Oneri"

            .CNGCLabel25.Text = "Accredita a"
            .CNGCLabel26.Text = "Rkd Nr."
            .CNGCLabel3.Text = "Sede"

            .CNGCLabel30.Text = "Diff.Cambio"
            .CNGCLabel31.Text = "Difference"
            .CNGCLabel32.Text = "InforEuro F10"

            .CNGCLabel4.Text = "Valuta"
            .CNGCLabel5.Text = "Description"
            .CNGCLabel6.Text = "Importo in Currency"
            .CNGCLabel7.Text = "Use InforEuro/BdI"
            .CNGCLabel8.Text = "Contra Value in € F10 - F11"
            .CNGCLabel9.Text = "Contra Value LiFo  in €"

            ' The fallback Fhq group mixes Italian and English captions, for example "Conto" next
            ' to "Field charged" and "Office Charged".
            .FhqLabel1.Text = "Data"
            .FhqLabel11.Text = "Record Nr."
            .FhqLabel13.Text = "Conto"
            .FhqLabel14.Text = "Field charged"
            .FhqLabel15.Text = "Data Report"

            .FhqLabel18.Text = "Valuta"
            .FhqLabel19.Text = "Tasso"
            .FhqLabel2.Text = "Progetto"

            .FhqLabel20.Text = "Conto Invio F.di"
            .FhqLabel21.Text = "Receiving Loan  to Branch"
            .FhqLabel22.Text = "Office Charged"

            .FhqLabel3.Text = "Description"

            .FhqLabel4.Text = "Importo Totale"
            .FhqLabel7.Text = "Netto €"

            .FPLabel1.Text = "Progetto"
            .FPLabel11.Text = "Descrizione"
            .FPLabel2.Text = "Data"

            .FPLabel21.Text = "Contratto Donor"
            .FPLabel22.Text = "Sede Comp."
            .FPLabel23.Text = "Sede Amm."
            .FPLabel3.Text = "Valuta"
            .FPLabel4.Text = "Dare"
            .FPLabel5.Text = "Donor"
            .FPLabel6.Text = "Totale progetto"

            .FPLabel8.Text = "Avere"
            .FRLLabel1.Text = "Data report"
            .FRLLabel11.Text = "N° transazione"
            .FRLLabel12.Text = "Conto delle spese"
            .FRLLabel13.Text = "Conto da accreditare"

            ' FRLLabel14 reads "Contatto" in the fallback.
            .FRLLabel14.Text = "Contatto"
            .FRLLabel18.Text = "Valuta"
            .FRLLabel19.Text = "Tasso calcolato"
            .FRLLabel2.Text = "Progetto"

            .FRLLabel20.Text = "Conto dei trasferimenti fondi"
            .FRLLabel21.Text = "Trasferimenti valuta"
            .FRLLabel22.Text = "Sede Competenza"

            .FRLLabel24.Text = "Sede Amministrativa"
            .FRLLabel3.Text = "Usa InforEuro"
            .FRLLabel30.Text = "Differenza Cambio"
            .FRLLabel31.Text = "Diff. Cambio InforEuro"
            .FRLLabel32.Text = "Val. InforEuro"

            .FRLLabel4.Text = "Lordo ricevuto"
            .FRLLabel5.Text = "Descrizione"
            .FRLLabel6.Text = "Spese locali"
            .FRLLabel7.Text = "€ netti inviati"
            .FRLLabel8.Text = "Netto ricevuto"
            .FRLLabel9.Text = "Data Contabilità"

            .IDLabel1.Text = "Data"
            .IDLabel11.Text = "N° transazione"
            .IDLabel13.Text = "Conto da accreditare"

            .IDLabel18.Text = "Valuta"
            .IDLabel19.Text = "Tasso"
            .IDLabel2.Text = "Progetto"

            .IDLabel21.Text = "Incasso Donor"
            .IDLabel22.Text = "Sede Competenza"
            .IDLabel24.Text = "Sede Amministrativa"

            .IDLabel3.Text = "Finanziamenti ricevuti"
            .IDLabel4.Text = "N° transazione"
            .IDLabel5.Text = "Donor"

            .IDLabel7.Text = "€ incassati"
            .IDLabel8.Text = "Netto ricevuto"
            .IDLabel9.Text = "Descrizione"

            .IDLLabel1.Text = "Data"
            .IDLLabel11.Text = "Record Nr."
            .IDLLabel13.Text = "Al Conto"

            .IDLLabel19.Text = "Tasso"
            .IDLLabel2.Text = "Progetto"
            .IDLLabel21.Text = "Incasso Donor in Loco"

            .IDLLabel22.Text = "Sede"
            .IDLLabel3.Text = "Conto Debiti v/Donor"
            .IDLLabel4.Text = "Record Nr."

            .IDLLabel5.Text = "Field charged"
            .IDLLabel6.Text = "Donor"
            .IDLLabel7.Text = "Valuta"

            .IDLLabel8.Text = "Importo"
            .IDLLabel9.Text = "Description"
            .IDLLabel99.Text = "Valore in €"

            .IPR_Label1.Text = "Data"
            .IPR_Label10.Text = "Received"
            .IPR_Label11.Text = "Record Nr."
            .IPR_Label12.Text = "Oneri"
            .IPR_Label13.Text = "Dal Conto"
            .IPR_Label14.Text = "Field charged"
            .IPR_Label15.Text = "Data Report"

            .IPR_Label18.Text = "Valuta"
            .IPR_Label19.Text = "Tasso"
            .IPR_Label2.Text = "Progetto"
            .IPR_Label20.Text = "Conto Invio F.di"
            .IPR_Label21.Text = "Trasf. Tra le Sedi"

            .IPR_Label22.Text = "Office Charged"
            .IPR_Label3.Text = "Description"
            .IPR_Label4.Text = "Importo Totale"
            .IPR_Label6.Text = "Oneri Locali"

            .IPR_Label7.Text = "Netto €"
            .IPR_Label8.Text = "Importo Netto"
            ' "PartitaDoppia" is written as one word without a space; the other branches use two
            ' words.
            .Label21.Text = "PartitaDoppia"

            .Label24.Text = "Movimenti di Fondi Progetti"
            .Label25.Text = "Prestito tra Prog."
            .Label26.Text = "Trasf Fondi a HQ"

            .Label27.Text = "Fondi Ass. in Valuta"
            .Label28.Text = "Fondi assegnati ai progetti"
            .Label29.Text = "A"

            .Label30.Text = "Valuta"
            .Label31.Text = "Sede Amm"
            .Label32.Text = "Saldi Incasso Donor"
            .Label33.Text = "Trasf."
            .Label34.Text = "Disp. Currencies"

            .Label35.Text = "Reimburse to NGO"
            .Label36.Text = "Trasf. A Sede"
            .Label37.Text = "Stringa"
            .Label38.Text = "Sede"
            .Label39.Text = "Progetto"

            .Label40.Text = "Importo"
            .Label41.Text = "Ultimo Numero Reg."
            .Label42.Text = "Da"
            .Label43.Text = "Saldi"

            ' The fallback caption uses an ordinary space after the colon, with no ChrW(160).
            .RadioButton1.Text = "Visualizza: Digit B.Items"
            .RadioButton2.Text = "Solo B.Items Progetto A---->Z"
            .RadioButton3.Text = "Elimina Filtri"

            ' The fallback tab headers are mostly short abbreviations such as "Trasf. dalla Sede",
            ' so they take less width than the ES or PO headers.
            .TabPage1.Text = "Prestito a Progetti"
            .TabPage14.Text = "Firma Progetto"
            .TabPage15.Text = "Incasso Donor HQ"
            .TabPage16.Text = "Incasso Donor Loco"
            .TabPage17.Text = "Acquisto Valuta in Sede"
            .TabPage18.Text = "Trasf. dalla Sede"
            .TabPage19.Text = "Trasf. Ricevuti"
            .TabPage2.Text = "Fondi ricevuti in HQ"
            .TabPage20.Text = "Cambio Val./ Prestito a Prog"
            .TabPage21.Text = "Rimb. A ONG"
            .TabPage22.Text = "Invio fondi ad HQ"
            .TabPage23.Text = "Compensazioni"
            .TabPage25.Text = "Prestito tra sedi"
            .TabPage3.Text = "Visualizzazioni"

            .TCOMCombo4.Text = "Seleziona"
            .TCOMCombo7.Text = "Seleziona"
            .TCOMDescrizione.Text = "Compensations between projects"
            .TCOMFrame5.Text = "Cambio"
            .TCOMFrame7.Text = "Valuta Ricevuta"

            .TCOMLabel1.Text = "Data"
            .TCOMLabel10.Text = "Field"
            .TCOMLabel11.Text = "Field"
            .TCOMLabel12.Text = "Tasso di Cambio"
            .TCOMLabel13.Text = "Conto"
            .TCOMLabel14.Text = "Addeb. A"
            .TCOMLabel16.Text = "Progetto"
            .TCOMLabel17.Text = "Netto Ricev.to"
            .TCOMLabel18.Text = "Oneri Locali"
            .TCOMLabel19.Text = "Tasso di Cambio"
            .TCOMLabel2.Text = "Progetto"
            .TCOMLabel20.Text = "Received"
            .TCOMLabel21.Text = "Compensazioni"
            .TCOMLabel22.Text = "Sede"
            .TCOMLabel23.Text = "Valuta"
            .TCOMLabel24.Text = "Oneri"
            .TCOMLabel25.Text = "Accredita a"
            .TCOMLabel26.Text = "Rkd Nr."
            .TCOMLabel3.Text = "Sede"
            .TCOMLabel30.Text = "Diff.Cambio"
            .TCOMLabel31.Text = "Difference"
            .TCOMLabel32.Text = "InforEuro"
            .TCOMLabel4.Text = "Valuta"
            .TCOMLabel5.Text = "Description"
            .TCOMLabel6.Text = "Importo in Currency"
            .TCOMLabel7.Text = "Use InforEuro"
            .TCOMLabel8.Text = "Contra Value in €"
            .TCOMLabel9.Text = "Contra Value LiFo  in €"

            ' In the fallback, THqHqLabel3 reads "Descrizione" while IPR_Label3 reads
            ' "Description"; all other THqHq and IPR_ lines here match.
            .THqHqLabel1.Text = "Data"
            .THqHqLabel10.Text = "Received"
            .THqHqLabel11.Text = "Record Nr."
            .THqHqLabel12.Text = "Oneri"
            .THqHqLabel13.Text = "Dal Conto"
            .THqHqLabel14.Text = "Field charged"
            .THqHqLabel15.Text = "Data Report"

            .THqHqLabel18.Text = "Valuta"
            .THqHqLabel19.Text = "Tasso"
            .THqHqLabel2.Text = "Progetto"
            .THqHqLabel20.Text = "Conto Invio F.di"
            .THqHqLabel21.Text = "Trasf. Tra le Sedi"

            .THqHqLabel22.Text = "Office Charged"
            .THqHqLabel3.Text = "Descrizione"
            .THqHqLabel4.Text = "Importo Totale"
            .THqHqLabel6.Text = "Oneri Locali"

            .THqHqLabel7.Text = "Netto €"
            .THqHqLabel8.Text = "Importo Netto"
            .THqHqLabel9.Text = "BADGE"

            ' Fallback TLHQ follows THqHq except at label 21 "Prestito a Sede" and label 6
            ' "Oneri", and it uses "Descrizione" at label 3 as THqHq does.
            .TLHQLabel1.Text = "Data"
            .TLHQLabel10.Text = "Received"
            .TLHQLabel11.Text = "Record Nr."
            .TLHQLabel12.Text = "Oneri"

            .TLHQLabel13.Text = "Dal Conto"
            .TLHQLabel14.Text = "Field charged"
            .TLHQLabel15.Text = "Data Report"

            .TLHQLabel18.Text = "Valuta"
            .TLHQLabel19.Text = "Tasso"
            .TLHQLabel2.Text = "Progetto"
            .TLHQLabel20.Text = "Conto Invio F.di"
            .TLHQLabel21.Text = "Prestito a Sede"

            .TLHQLabel22.Text = "Office Charged"
            .TLHQLabel3.Text = "Descrizione"
            .TLHQLabel4.Text = "Importo Totale"
            .TLHQLabel6.Text = "Oneri"

            .TLHQLabel7.Text = "Netto €"
            .TLHQLabel8.Text = "Importo Netto"
            ' TONGFrame5 and TONGFrame7 read "Pagamento" and "Introito" in the fallback.
            .TONGFrame5.Text = "Pagamento"
            .TONGFrame7.Text = "Introito"

            .TONGLabel1.Text = "Data"
            .TONGLabel10.Text = "Sede Amm."
            .TONGLabel11.Text = "Sede Amm."
            .TONGLabel12.Text = "Tasso di Cambio"

            .TONGLabel14.Text = "Conto Addebito"
            .TONGLabel15.Text = "Contra Value LiFo  in €"
            .TONGLabel16.Text = "Progetto"

            .TONGLabel17.Text = "Netto ricevuto"
            .TONGLabel18.Text = "Spese"
            .TONGLabel19.Text = "Tasso di cambio"

            .TONGLabel2.Text = "Progetto"
            .TONGLabel20.Text = "Incasso"
            ' The apostrophe in "all'ONG" sits inside the string literal, so it does not start a
            ' comment.
            .TONGLabel21.Text = "Rimborsi all'ONG Spese anticipate"

            .TONGLabel22.Text = "Sede"
            .TONGLabel23.Text = "Valuta"
            .TONGLabel24.Text = "Spese"
            .TONGLabel25.Text = "Conto Accredito"
            .TONGLabel26.Text = "Rkd Nr."
            .TONGLabel27.Text = "Donor"

            .TONGLabel3.Text = "Sede"
            .TONGLabel30.Text = "Differenza Cambio"
            .TONGLabel31.Text = "Differenza C."
            .TONGLabel32.Text = "InforEuro"

            .TONGLabel4.Text = "Valuta"
            .TONGLabel6.Text = "Importo in Valuta"
            .TONGLabel7.Text = "Usa InforEuro"
            .TONGLabel8.Text = "Valore in"
            .TONGLabel9.Text = "Descrizione"

            .TRFrame1.Text = "Euro"

            ' The fallback TR group keeps TRLabel4 and TRLabel5 equal at "Spese in Italia".
            .TRLabel1.Text = "Data"
            .TRLabel10.Text = "Netti inviati"
            .TRLabel11.Text = "N° transazione"
            .TRLabel12.Text = "Conto spese"
            .TRLabel13.Text = "Conto da addebitare"

            .TRLabel16.Text = "Addebito in val."
            .TRLabel2.Text = "Progetto"
            .TRLabel20.Text = "Conto dei trasferimenti fondi"
            .TRLabel21.Text = "Trasferimenti ai Progetti"
            .TRLabel22.Text = "Sede Competenza"

            .TRLabel24.Text = "Sede Amministrativa"
            .TRLabel27.Text = "BADGE"
            .TRLabel3.Text = "Lordo addebitato"
            .TRLabel4.Text = "Spese in Italia"
            .TRLabel5.Text = "Spese in Italia"
            .TRLabel6.Text = "Descrizione"
            .TRLabel7.Text = "€ netti inviati"
            .TRLabel8.Text = "Valuta"
            .TRLabel9.Text = "Cambio in €"

            ' These are the last assignments. After End Select the routine returns, and the On
            ' Error Resume Next mode ends with it, so the caller's own error handling is
            ' unaffected.
            .ViewCommand5.Text = "Visualizzazione"
            .ViewCommand6.Text = "Movimenti"
            .ViewRB1.Text = "Trasf. A Sede"
            .ViewRB2.Text = "Cambi"
            .ViewRB3.Text = "Installments"
            .ViewRB4.Text = "Compensazioni"

            .ViewRB5.Text = "Prestito tra Prog."
            .ViewRB6.Text = "Trasf. Ricevuti"
            .ViewRB7.Text = "Prestito a HQ"
            .ViewRB8.Text = "Trasf. to ONG"

            End With
        End Select

    End Sub


End Module
