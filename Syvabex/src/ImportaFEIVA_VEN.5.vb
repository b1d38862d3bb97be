' Reads one line of an XML electronic invoice at a time with plain string matching, not an XML
' parser, and returns the text between the line's first tag and its closing tag. It also stores
' that value into shared fields of the form, chosen by which tag the line holds and which section
' flags the caller has set (FE_RitFisc, FE_Cassa, FE_For1, FE_Cliente, FE_Corpo, FE_Piede).
' Line-item values go into arrays at index F and summary values into arrays at index FI, so the
' caller must set the flags and both indices before passing each line. Decimal points in amounts
' and rates are turned into commas before they are stored.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ' Dichiarazioni private

    Private Function SotituisciDes(ByVal Valore As String, ByVal C_Riga As Integer) As String
        ' Any runtime error, such as F or FI falling outside an array's bounds, skips only the
        ' failing statement, so the function carries on and still returns whatever value it has
        ' already extracted.
        On Error Resume Next
        Dim m As String
        ' Any line rejected by the checks below returns this empty result.
        SotituisciDes = ""
        If IsNt(C_Riga) Then Exit Function
        If IsNt(Valore) Then Exit Function
        Dim PosInizio As Integer = InStr(Valore, ">")
        Dim PosFine As Integer
        ' A line with no ">" (position 0), or one that starts with ">" (position 1), is not
        ' treated as a tag and yields "".
        If PosInizio <= 1 Then Exit Function
        ' Keeps everything after the first ">": for "<Numero>12.5</Numero>", PosInizio is 8 and m
        ' becomes "12.5</Numero>".
        m = Microsoft.VisualBasic.Right(Valore, Len(Valore) - PosInizio)
        PosFine = InStr(m, "</")
        ' With no closing tag, the value runs on past this line; that partial text is kept only in
        ' the body section, and elsewhere the line yields "".
        If PosFine <= 0 Then
            If FE_Corpo = False Then Exit Function
            If Valore Like "<Descrizione>*" Then
                m = Replace(m, "<Descrizione>", "")
            End If
        Else
            ' Cuts at the first "</": "12.5</Numero>" has PosFine 5, which gives "12.5".
            m = Microsoft.VisualBasic.Left(m, PosFine - 1)
        End If

        SotituisciDes = m
        ' Withholding amounts and rates are stored with a comma decimal separator, so "20.00"
        ' becomes "20,00".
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
            ' These patterns have no trailing "*", so they match only when the closing tag ends
            ' the line, with nothing after it.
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

        ' Header values are captured whatever section flag is set.
        If Valore Like "*<FormatoTrasmissione>*</FormatoTrasmissione>*" Then
            C_FormatoTrasmissione = SotituisciDes
        End If
        If Valore Like "*<CodiceDestinatario>*</CodiceDestinatario>*" Then
            C_CodiceDestinatario = SotituisciDes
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
            C_Numero = Replace(SotituisciDes, ".", ",") '  testo
        End If
        If Valore Like "*<ImportoTotaleDocumento>*</ImportoTotaleDocumento>*" Then
            C_ImportoTotaleDocumento = Replace(SotituisciDes, ".", ",") '  numerica
        End If
        If Valore Like "*<Causale>*</Causale>*" Then
            C_Causale = SotituisciDes '  testo
        End If
        ' The causal falls back to the first Descrizione seen while C_Causale is still empty,
        ' which can be a line-item description; a later Causale line still overwrites it.
        If IsNt(C_Causale) Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                C_Causale = SotituisciDes '  testo
            End If
        End If
        ' IdCodice and IdPaese go to different fields depending on whether the supplier flag or
        ' the client flag is set; if both flags are set, both sets of fields are filled from the
        ' same line.
        If FE_For1 Then
            If Valore Like "*<IdCodice>*</IdCodice>*" Then
                C_IdParIvaC = SotituisciDes
            End If
            If Valore Like "*<IdPaese>*</IdPaese>*" Then
                C_IdPaese1 = SotituisciDes
            End If
        End If
        If FE_Cliente Then
            If Valore Like "*<Denominazione>*</Denominazione>*" Then
                C_NomeSocietà = SotituisciDes
            End If
            If Valore Like "*<Nome>*</Nome>*" Then
                C_Nome = SotituisciDes
            End If
            If Valore Like "*<Cognome>*</Cognome>*" Then
                C_cognome = SotituisciDes
            End If

            If Valore Like "*<Telefono>*</Telefono>*" Then
                ' Contact details are written straight into the form's text boxes instead of into
                ' fields.
                TelefonoUfficio.Text = SotituisciDes
            End If
            If Valore Like "*<Fax>*</Fax>*" Then
                Fax.Text = SotituisciDes
            End If
            If Valore Like "*<Email>*</Email>*" Then
                Indirizzopostaelettronica.Text = SotituisciDes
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
            If Valore Like "*<IdCodice>*</IdCodice>*" Then
                C_Codice = SotituisciDes
            End If
            If Valore Like "*<CodiceFiscale>*</CodiceFiscale>*" Then
                C_CodiceFiscale = SotituisciDes
            End If
            If Valore Like "*<IdPaese>*</IdPaese>*" Then
                C_IdPaese = SotituisciDes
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
            C_Numero = Replace(SotituisciDes, ".", ",") '  testo
        End If
        If Valore Like "*<ImportoTotaleDocumento>*</ImportoTotaleDocumento>*" Then
            C_ImportoTotaleDocumento = Replace(SotituisciDes, ".", ",") '  numerica
        End If
        If Valore Like "*<Causale>*</Causale>*" Then
            C_Causale = SotituisciDes '  testo
        End If

        If IsNt(C_Causale) Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                C_Causale = SotituisciDes '  testo
            End If
        End If

        If FE_Corpo Then
            ' Line-item values are stored per item at index F, which the caller must point at the
            ' current item before its lines arrive.
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                Stringa = SotituisciDes
                C_Descrizione(F) = Stringa
            End If
            Stringa = C_Descrizione(F)
            ' A description line with no closing tag at all is stored as the first part of a
            ' description that continues on later lines; the earlier no-closing-tag branch already
            ' took the text after the opening tag.
            If Valore Like "*<Descrizione>*" And InStr(1, Valore, "</") = 0 Then
                C_Descrizione(F) = SotituisciDes
                Stringa = C_Descrizione(F)
            End If
            Stringa = C_Descrizione(F)

            ' Quantities and prices are converted to comma decimals for the same item index F.
            If Valore Like "*<Quantita>*</Quantita>*" Then
                C_Quantita(F) = Replace(SotituisciDes, ".", ",")

            End If
            If Valore Like "*<PrezzoUnitario>*</PrezzoUnitario>*" Then
                C_PrezzoUnitario(F) = Replace(SotituisciDes, ".", ",")

            End If
            If Valore Like "*<PrezzoTotale>*</PrezzoTotale>*" Then
                C_PrezzoTotale(F) = Replace(SotituisciDes, ".", ",")
                Stringa = C_PrezzoTotale(F)
            End If
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>*" Then
                C_AliquotaIVA(F) = Replace(SotituisciDes, ".", ",")
            End If


            ' The line's Ritenuta flag is kept as text, without decimal conversion.
            If Valore Like "*<Ritenuta>*</Ritenuta>*" Then
                C_ImpRF(F) = SotituisciDes
            End If
        End If
        ' Summary values go into arrays at index FI, the summary block currently being read.
        If FE_Piede Then
            If Valore Like "*<ImponibileImporto>*</ImponibileImporto>*" Then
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

        ' Payment data is captured in any section and kept as single values, so a later payment
        ' line overwrites an earlier one.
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
        ' While no ImportoPagamento has been read, the payment amount is reset to the document
        ' total on every call, so it follows C_ImportoTotaleDocumento until an explicit amount
        ' arrives.
        If IsNt(C_ImportoPagamento) Then
            C_ImportoPagamento = C_ImportoTotaleDocumento
        End If

        If Valore Like "*<IBAN>*</IBAN>*" Then
            C_IBAN = SotituisciDes
        End If
        ' The extracted value is returned even when no tag pattern matched, so callers also get
        ' the text of tags this function does not store.
        Return SotituisciDes

    End Function

End Class
