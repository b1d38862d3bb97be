' Reads one line of invoice XML written with FatturaPA tag names, takes the text between the first
' ">" and the next "</", and stores it in the form's fields for that element. The section being
' read is chosen by form-level flags set elsewhere: FE_For1 or FE_Cliente for the parties,
' FE_RitFisc for withholding, FE_Cassa for the pension fund, FE_Corpo for detail lines and
' FE_Piede for VAT summaries. Detail values go into arrays indexed by F, and summary values into
' arrays indexed by FI, so the caller must set those indexes before passing each line. Decimal
' points in numbers become commas before they are stored.
Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.
#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.
#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.
#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.
#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.
#Disable Warning BC42105 ' Anche se le istruzioni di funzione non vengono eseguite, procedere con l'analisi del flusso di dati per l'istruzione di funzione.



    Private Function SotituisciDes(ByVal Valore As String, ByVal C_Riga As Integer) As String
        ' With On Error Resume Next, a runtime error only skips the failing statement. An F or FI
        ' outside its array's bounds is an example, and parsing goes on with the next tag test.
        On Error Resume Next
        ' An empty result is returned whenever a line is rejected below, and no field is assigned
        ' in that case.
        SotituisciDes = ""
        If IsNt(C_Riga) Then Exit Function
        If IsNt(Valore) Then Exit Function
        Dim Appoggio As String


        Dim P As Integer
        P = InStr(Valore, ">")
        ' A result of 0 means there is no ">" at all, and 1 means the line starts with ">". In
        ' both cases the line is not treated as an element.
        If P <= 1 Then Exit Function
        ' Example: for "  <Quantita>2.00</Quantita>" the first ">" is at position 12, so Appoggio
        ' becomes "2.00</Quantita>".
        Appoggio = Strings.Right(Valore, Len(Valore) - P)
        P = InStr(Appoggio, "</")
        ' Without a closing tag, only a Descrizione line inside the detail section is kept, as the
        ' rest of the line. Any other opening-only line, such as a container tag, returns "".
        If P <= 0 Then
            If FE_Corpo Then
                If Valore Like "<Descrizione>*" Then
                    Appoggio = Replace(Appoggio, "<Descrizione>", "")
                End If
            Else
                Exit Function
            End If
        Else
            ' In the example, "</" is at position 5, so the first 4 characters give "2.00".
            Appoggio = Strings.Left(Appoggio, P - 1)
        End If
        SotituisciDes = Appoggio
        ' The country code goes to one of two fields, depending on whether the first party block
        ' is active.
        If Valore Like "*<IdPaese>*</IdPaese>*" Then
            If FE_For1 Then
                C_IdPaese = SotituisciDes
            Else
                C_IdPaese1 = SotituisciDes
            End If
        End If
        If Valore Like "*<IdCodice>*</IdCodice>*" Then
            If FE_Cliente Then
                C_IdParIvaC = SotituisciDes
            Else
                If FE_For1 Then
                    C_Codice = SotituisciDes
                End If
            End If
        End If
        If FE_RitFisc Then
            If Valore Like "*ImportoRitenuta>*</ImportoRitenuta>*" Then
                C_RitFisc = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<AliquotaRitenuta>*</AliquotaRitenuta>*" Then
                C_AliqRF = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<CausalePagamento>*</CausalePagamento>*" Then
                C_CausRF = SotituisciDes
            End If
        End If

        If FE_Cassa Then
            ' This pattern and several below have no trailing "*", so they match only when the
            ' closing tag ends the line. Trailing spaces or a carriage return stop the match.
            If Valore Like "*<TipoCassa>*</TipoCassa>" Then
                C_TipoCassa = SotituisciDes
            End If
            If Valore Like "*<AlCassa>*</AlCassa>" Then
                C_AlCassa = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<ImportoContributoCassa>*</ImportoContributoCassa>*" Then
                C_ImportoCassa = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<ImponibileCassa>*</ImponibileCassa>" Then
                C_ImponibileCassa = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>" Then
                C_AliquotaIVACassa = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<Ritenuta>*</Ritenuta>" Then
                C_RitCassa = SotituisciDes
            End If
        End If
        If Valore Like "*<FormatoTrasmissione>*</FormatoTrasmissione>*" Then
            C_FormatoTrasmissione = SotituisciDes
        End If
        If Valore Like "*<CodiceDestinatario>*</CodiceDestinatario>*" Then
            C_CodiceDestinatario = SotituisciDes
        End If


        If FE_For1 Then
            If Valore Like "*<CodiceFiscale>*</CodiceFiscale>*" Then
                C_CodiceFiscale = SotituisciDes
            End If
            If Valore Like "*<Indirizzo>*</Indirizzo>*" Then
                C_Indirizzo = SotituisciDes
            End If
            If Valore Like "*<CAP>*</CAP>*" Then
                C_CAP = SotituisciDes
            End If
            If Valore Like "*<Comune>*</Comune>*" Then
                C_Città = SotituisciDes
            End If
            If Valore Like "*<Provincia>*</Provincia>*" Then
                C_StatoOProvincia = SotituisciDes
            End If
            If Valore Like "*<Nazione>*</Nazione>*" Then
                C_Nazione = SotituisciDes
            End If
            If Valore Like "*<Denominazione>*</Denominazione>*" Then
                C_NomeSocietà = SotituisciDes
            End If
            If Valore Like "*<Nome>*</Nome>*" Then
                C_Nome = SotituisciDes
            End If
            If Valore Like "*<Cognome>*</Cognome>*" Then
                C_cognome = SotituisciDes
            End If
            ' The supplier's contact details go straight into text boxes, not into C_ fields.
            If Valore Like "*<Telefono>*</Telefono>*" Then
                TelefonoUfficio.Text = SotituisciDes
            End If
            If Valore Like "*<Fax>*</Fax>*" Then
                Fax.Text = SotituisciDes
            End If
            If Valore Like "*<Email>*</Email>*" Then
                Indirizzopostaelettronica.Text = SotituisciDes
            End If
        End If
        If Valore Like "*<TipoDocumento>*</TipoDocumento>*" Then
            C_TipoDocumento = SotituisciDes
        End If
        If Valore Like "*<Divisa>*</Divisa>*" Then
            C_ISOVal = SotituisciDes
        End If
        If Valore Like "*<Data>*</Data>*" Then
            C_Data = SotituisciDes
        End If
        If Valore Like "*<Numero>*</Numero>*" Then
            ' The number gets the same "." to "," swap as the amounts.
            C_Numero = Replace(SotituisciDes, ".", ",")
        End If
        If Valore Like "*<ImportoTotaleDocumento>*</ImportoTotaleDocumento>*" Then
            C_ImportoTotaleDocumento = Replace(SotituisciDes, ".", ",")
        End If
        If Valore Like "*<Causale>*</Causale>*" Then
            C_Causale = SotituisciDes
        End If
        ' While IsNt holds for C_Causale, any Descrizione element in any section fills it. This
        ' includes a detail-line description when no Causale came first.
        If IsNt(C_Causale) Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                C_Causale = SotituisciDes
            End If
        End If
        If FE_Corpo Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                Stringa = SotituisciDes
                C_Descrizione(F) = Stringa
            End If
            ' Stringa always ends up holding the current line's description, whether or not this
            ' line changed it.
            Stringa = C_Descrizione(F)
            ' This catches a description whose closing tag is on a later line. The early-exit
            ' branch above passed such a line through with its text after the first ">".
            If Valore Like "*<Descrizione>*" And InStr(1, Valore, "</") = 0 Then
                C_Descrizione(F) = SotituisciDes
                Stringa = C_Descrizione(F)
            End If
            Stringa = C_Descrizione(F)
            If Valore Like "*<Quantita>*</Quantita>*" Then
                ' Example: "2.00" is stored as "2,00" in C_Quantita(F).
                C_Quantita(F) = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<PrezzoUnitario>*</PrezzoUnitario>*" Then
                C_PrezzoUnitario(F) = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<PrezzoTotale>*</PrezzoTotale>*" Then
                C_PrezzoTotale(F) = Replace(SotituisciDes, ".", ",")
                Stringa = C_PrezzoTotale(F)
            End If
            ' The same AliquotaIVA tag is stored per detail line here and per summary row under
            ' FE_Piede. If FE_Cassa is also set, it goes to the pension fund rate too.
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>*" Then
                C_AliquotaIVA(F) = Replace(SotituisciDes, ".", ",")
            End If
        End If
        If FE_Piede Then
            If Valore Like "*<ImponibileImporto>*</ImponibileImporto>*" Then
                ' Each VAT summary field is written to slot FI, so one summary row fills up over
                ' several calls that share the same FI.
                C_ImponibileImporto(FI) = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>*" Then
                C_AliquotaIVAP(FI) = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<Imposta>*</Imposta>*" Then
                C_Imposta(FI) = Replace(SotituisciDes, ".", ",")
            End If
            If Valore Like "*<EsigibilitaIVA>*</EsigibilitaIVA>*" Then
                C_EsigibilitaIVA(FI) = SotituisciDes
            End If
            If Valore Like "*<RiferimentoNormativo>*</RiferimentoNormativo>*" Then
                C_RiferimentoNormativo(FI) = SotituisciDes
            End If
        End If
        If Valore Like "*<CondizioniPagamento>*</CondizioniPagamento>*" Then
            C_CondizioniPagamento = SotituisciDes
        End If
        If Valore Like "*<ModalitaPagamento>*</ModalitaPagamento>*" Then
            C_ModalitaPagamento = SotituisciDes
        End If
        If Valore Like "*<DataScadenzaPagamento>*</DataScadenzaPagamento>*" Then
            C_DataScadenzaPagamento = SotituisciDes
        End If
        If Valore Like "*<ImportoPagamento>*</ImportoPagamento>*" Then
            C_ImportoPagamento = Replace(SotituisciDes, ".", ",")
        End If
        ' This runs on every call, so while no ImportoPagamento has been read, the payment amount
        ' follows the document total parsed so far. A later ImportoPagamento line overwrites it.
        If IsNt(C_ImportoPagamento) Then
            C_ImportoPagamento = C_ImportoTotaleDocumento
        End If
        If Valore Like "*<IBAN>*</IBAN>*" Then
            C_IBAN = SotituisciDes
        End If
    End Function

End Class
