' Sets the captions of the form's delete button and labels from the client language code held in
' Id_LinguaClient. It handles English, Spanish, Portuguese and French, and falls back to Italian.
' Every branch sets the same 24 controls in the same order, so switching language replaces each of
' those captions. It must run after the form's controls exist, because failed assignments are
' silently skipped rather than reported.
Partial Friend Class Transferhq_IE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the controls named in the branches change. Any other label keeps the text it already
    ''' had. A new translatable control has to be added to every branch, or it will show stale text
    ''' after a language switch.
    ''' </summary>
    Private Sub TraduciFormTransferhq_IE()

        ' With this in place, any assignment that throws is skipped and the rest still run. For
        ' example, if a control were not yet created, that assignment is skipped. The form could
        ' then show a mix of languages with no error raised to the caller.
        On Error Resume Next
        ' Each Case is an exact match on a two-letter code. A value that matches none of the
        ' listed codes, including an empty or unset one, goes to Case Else and gets Italian
        ' captions.
        Select Case Id_LinguaClient

            ' English captions. Label3 reads "Use InforEuro" here and in the Portuguese branch.
            ' Label32 is the same "Val. InforEuro" in every branch.
            Case "EN"
                Command2.Text = "Delete"
                Label1.Text = "Report Date"
                Label10.Text = "Currency Exchange"
                Label11.Text = "Transaction No"
                Label12.Text = "Expenditures"
                Label13.Text = "Account to be credited"
                Label14.Text = "Deb/Creditor"
                Label18.Text = "Currency"
                Label19.Text = "Rate computed"
                Label2.Text = "Project"
                Label20.Text = "Account funds transfer"
                Label21.Text = "Transfers"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label3.Text = "Use InforEuro"
                Label30.Text = "Exchange difference"
                Label31.Text = "Exchange Diff. InforEuro"
                Label32.Text = "Val. InforEuro"
                Label4.Text = "Gross received"
                Label5.Text = "Description"
                Label6.Text = "Local Expenditures"
                Label7.Text = "€ net sent"
                Label8.Text = "Net received"
                Label9.Text = "Date Accounting"

            ' Spanish captions. They are assigned without the Me prefix, as in the English and
            ' fallback branches. In Visual Basic this refers to the same form controls as
            ' Me.Label1 and the like used in the Portuguese and French branches.
            Case "ES"
                Command2.Text = "Borrar"
                Label1.Text = "Informe Fecha"
                Label10.Text = "T. Cambio De Moneda"
                Label11.Text = "Número de transacción"
                Label12.Text = "Cuenta de los gastos"
                Label13.Text = "Cuenta C/partida"
                Label14.Text = "Deu/Acreedore"
                Label18.Text = "Moneda"
                Label19.Text = "Tasa calculada"
                Label2.Text = "Proyecto"
                Label20.Text = "Cuenta Transferencias de fondos"
                Label21.Text = "Transferencias de divisas"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label3.Text = "Uso InforEuro"
                Label30.Text = "Diferencia de cambio"
                Label31.Text = "Dif. Câmbios InforEuro"
                Label32.Text = "Val. InforEuro"
                Label4.Text = "Recibida bruto"
                Label5.Text = "Descripción"
                Label6.Text = "Gastos Locales"
                Label7.Text = "€ neto enviado"
                Label8.Text = "Neta recibida"
                Label9.Text = "Fecha de Contabilidad"

            ' The code "PO" selects the Portuguese captions. The Me prefix here changes nothing
            ' about which control is set.
            Case "PO"
                Me.Command2.Text = "Excluir"
                Me.Label1.Text = "Data do relatório"
                Me.Label10.Text = "T. Câmbio"
                Me.Label11.Text = "Transação Não"
                Me.Label12.Text = "Conta de despesas"
                Me.Label13.Text = "Conta a ser creditada"
                Me.Label14.Text = "Cre/Devedores"
                Me.Label18.Text = "Moeda"
                Me.Label19.Text = "Taxa de câmbio calculada"
                Me.Label2.Text = "Projeto"
                Me.Label20.Text = "Cuenta  Transferências de fundos"
                Me.Label21.Text = "Transferências de divisas"
                Me.Label22.Text = "Filial Comp."
                Me.Label24.Text = "Filial debitado"
                Me.Label3.Text = "Use InforEuro"
                Me.Label30.Text = "Diferença de câmbio"
                Me.Label31.Text = "Diferença de câmbio InforEuro"
                Me.Label32.Text = "Val. InforEuro"
                Me.Label4.Text = "Bruta recebida"
                Me.Label5.Text = "Descrição"
                Me.Label6.Text = "Despesas Local"
                Me.Label7.Text = "€ net enviado"
                Me.Label8.Text = "Líquido recebido"
                Me.Label9.Text = "Data de Contabilidade"

            ' French captions. They cover the same 24 controls as the other branches, so a later
            ' switch back to another language overwrites each of them.
            Case "FR"
                Me.Command2.Text = "Effacer"
                Me.Label1.Text = "Date du rapport"
                Me.Label10.Text = "Exchange"
                Me.Label11.Text = "Numéro de transaction"
                Me.Label12.Text = "Compte de dépenses"
                Me.Label13.Text = "Compte à créditer"
                Me.Label14.Text = "Déb/Créancier"
                Me.Label18.Text = "Devise"
                Me.Label19.Text = "Taux de change calculé"
                Me.Label2.Text = "Projet"
                Me.Label20.Text = "Compte Transfère des fonds"
                Me.Label21.Text = "Transferts de devises"
                Me.Label22.Text = "Branche Compétence"
                Me.Label24.Text = "Branche Adm"
                Me.Label3.Text = "Utilisez InforEuro"
                Me.Label30.Text = "L'écart de change"
                Me.Label31.Text = "Diff. Changer InforEuro"
                Me.Label32.Text = "Val. InforEuro"
                Me.Label4.Text = "Brut reçu"
                Me.Label5.Text = "Description"
                Me.Label6.Text = "Dépenses locales"
                Me.Label7.Text = "€ nets envoié"
                Me.Label8.Text = "Net reçu"
                Me.Label9.Text = "Date de comptabilité"

            ' Italian captions act as the default for every unmatched code. The Italian text
            ' therefore also appears whenever Id_LinguaClient holds a code the form does not list.
            Case Else
                Command2.Text = "Elimina"
                Label1.Text = "Data report"
                Label10.Text = "Cambio valuta"
                Label11.Text = "N° transazione"
                Label12.Text = "Conto delle spese"
                Label13.Text = "Conto da accreditare"
                Label14.Text = "Contatto"
                Label18.Text = "Valuta"
                Label19.Text = "Tasso calcolato"
                Label2.Text = "Progetto"
                Label20.Text = "Conto dei trasferimenti fondi"
                Label21.Text = "Trasferimenti valuta"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Amministrativa"
                Label3.Text = "Usa InforEuro"
                Label30.Text = "Differenza Cambio"
                Label31.Text = "Diff. Cambio InforEuro"
                Label32.Text = "Val. InforEuro"
                Label4.Text = "Lordo ricevuto"
                Label5.Text = "Descrizione"
                Label6.Text = "Spese locali"
                Label7.Text = "€ netti inviati"
                Label8.Text = "Netto ricevuto"
                Label9.Text = "Data Contabilità"

        End Select

    End Sub
End Class
