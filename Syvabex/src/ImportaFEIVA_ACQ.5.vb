' Pulls values out of single lines of invoice XML text and stores them in the form's variables,
' per-line arrays and a few text boxes. SotituisciDes takes one line, cuts out the text between
' the first ">" and the next "</", and matches the whole line against tag patterns to decide where
' that value goes. Shared flags such as FE_For1, FE_Cliente, FE_Corpo, FE_Piede, FE_Cassa and
' FE_RitFisc choose the section a line belongs to. The indexes F and FI choose the body row and
' the summary row being filled, so the caller must set the flags and indexes before passing each
' line. The function returns the extracted text, or an empty string when nothing was extracted.
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

#Region "PUBLIC"

#End Region
#Region "Variabili private"
#End Region
#Region "definizione variabili loacali"


#End Region
#Region "FUNZIONI PRIVATE"
    Private Function SotituisciDes(Valore As String, C_Riga As Integer) As String
        ' Any runtime error skips the failing statement and continues instead of raising, for
        ' example when F or FI is outside its array.
        On Error Resume Next
        SotituisciDes = ""
        If IsNothing.IsNt(C_Riga) Then Exit Function
        If IsNothing.IsNt(Valore) Then Exit Function
        'RICERCA DEL SIMBOLO ">"
        Dim K1, K2 As Integer, Riferimento As String, Campo As String
        K1 = InStr(Valore, ">")
        ' K1 is 0 when the line has no ">" and 1 when ">" is the first character. Both cases end
        ' the call with the empty result and store nothing.
        If K1 <= 1 Then Exit Function
        ' For "<Numero>123</Numero>", K1 is 8 and the length is 20, so Right keeps 12 characters:
        ' "123</Numero>". K2 is then 4, and Left keeps "123".
        Riferimento = Microsoft.VisualBasic.Right(Valore, Len(Valore) - K1)
        K2 = InStr(Riferimento, "</")
        If K2 <= 0 Then
            ' A line with no closing marker keeps its value only while FE_Corpo is set, where a
            ' description can run over several lines. In every other section the call exits.
            If FE_Corpo = False Then Exit Function
            If Valore Like "<Descrizione>*" Then
                Riferimento = Replace(Riferimento, "<Descrizione>", "")
            End If
        Else
            Riferimento = Microsoft.VisualBasic.Left(Riferimento, K2 - 1)
        End If
        SotituisciDes = Riferimento
        Campo = Riferimento

        ' These fields are read only while FE_RitFisc is set. Decimal values throughout have "."
        ' replaced by "," to give a comma decimal separator.
        If FE_RitFisc = True Then
            If Valore Like "*ImportoRitenuta>*</ImportoRitenuta>*" Then C_RitFisc = Replace(Campo, ".", ",")
            If Valore Like "*<AliquotaRitenuta>*</AliquotaRitenuta>*" Then C_AliqRF = Replace(Campo, ".", ",")
            If Valore Like "*<CausalePagamento>*</CausalePagamento>*" Then C_CausRF = Campo
        End If

        If FE_Cassa = True Then
            ' Patterns with no trailing "*" match only when the line ends exactly with the closing
            ' tag.
            If Valore Like "*<TipoCassa>*</TipoCassa>" Then C_TipoCassa = Campo
            If Valore Like "*<AlCassa>*</AlCassa>" Then C_AlCassa = Replace(Campo, ".", ",")
            If Valore Like "*<ImportoContributoCassa>*</ImportoContributoCassa>*" Then C_ImportoCassa = Replace(Campo, ".", ",")
            If Valore Like "*<ImponibileCassa>*</ImponibileCassa>" Then C_ImponibileCassa = Replace(Campo, ".", ",")
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>" Then C_AliquotaIVACassa = Replace(Campo, ".", ",")
            If Valore Like "*<Ritenuta>*</Ritenuta>" Then C_RitCassa = Campo
        End If

        If Valore Like "*<IdPaese>*</IdPaese>*" Then
            ' The same IdPaese tag goes to C_IdPaese under FE_For1 and to C_IdPaese1 otherwise.
            If FE_For1 = True Then C_IdPaese = Campo Else C_IdPaese1 = Campo
        End If
        If Valore Like "*<IdCodice>*</IdCodice>*" Then
            ' IdCodice is stored as C_IdParIvaC when FE_Cliente is set, as C_Codice when only
            ' FE_For1 is set, and is dropped otherwise.
            If FE_Cliente = True Then
                C_IdParIvaC = Campo
            Else
                If FE_For1 = True Then
                    C_Codice = Campo
                End If
            End If
        End If
        If Valore Like "*<FormatoTrasmissione>*</FormatoTrasmissione>*" Then C_FormatoTrasmissione = Campo
        If Valore Like "*<CodiceDestinatario>*</CodiceDestinatario>*" Then C_CodiceDestinatario = Campo
        If FE_For1 = True Then
            If Valore Like "*<CodiceFiscale>*</CodiceFiscale>*" Then C_CodiceFiscale = Campo
            If Valore Like "*<Indirizzo>*</Indirizzo>*" Then C_Indirizzo = Campo
            If Valore Like "*<CAP>*</CAP>*" Then C_CAP = Campo
            If Valore Like "*<Comune>*</Comune>*" Then C_Città = Campo
            If Valore Like "*<Provincia>*</Provincia>*" Then C_StatoOProvincia = Campo
            If Valore Like "*<Nazione>*</Nazione>*" Then C_Nazione = Campo
            If Valore Like "*<Denominazione>*</Denominazione>*" Then C_NomeSocietà = Campo
            If Valore Like "*<Denominazione>*</Denominazione>*" Then C_NomeSocietà = Campo
            If Valore Like "*<Nome>*</Nome>*" Then C_Nome = Campo
            If Valore Like "*<Cognome>*</Cognome>*" Then C_cognome = Campo
            ' Contact values are written straight into form text boxes.
            If Valore Like "*<Telefono>*</Telefono>*" Then TelefonoUfficio.Text = Campo
            If Valore Like "*<Fax>*</Fax>*" Then Fax.Text = Campo
            If Valore Like "*<Email>*</Email>*" Then Indirizzopostaelettronica.Text = Campo
        End If

        If Valore Like "*<TipoDocumento>*</TipoDocumento>*" Then C_TipoDocumento = Campo
        If Valore Like "*<Divisa>*</Divisa>*" Then C_ISOVal = Campo
        If Valore Like "*<Data>*</Data>*" Then C_Data = Campo
        If Valore Like "*<Numero>*</Numero>*" Then C_Numero = Campo
        If Valore Like "*<ImportoTotaleDocumento>*</ImportoTotaleDocumento>*" Then C_ImportoTotaleDocumento = Replace(Campo, ".", ",")
        If Valore Like "*<Causale>*</Causale>*" Then C_Causale = Campo
        ' A Descrizione line fills C_Causale only while IsNothing.IsNt still reports it unset, so
        ' it acts as a fallback for a missing Causale.
        If IsNothing.IsNt(C_Causale) Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then C_Causale = Campo
        End If

        ' Body values go into arrays at index F, one element per document line.
        If FE_Corpo = True Then
            If Valore Like "*<Descrizione>*</Descrizione>*" Then
                ApriDbSede.Stringa = Campo
                C_Descrizione(F) = ApriDbSede.Stringa

            End If
            'AGGIUNGE DESCRIZIONI SE PIU DI <LINEA> e </LINEA>
            ApriDbSede.Stringa = C_Descrizione(F)

            ' An opening Descrizione tag with no "</" starts a description split over lines. The
            ' text after ">" on this line becomes the stored description.
            If Valore Like "*<Descrizione>*" And InStr(1, Valore, "</") = 0 Then
                C_Descrizione(F) = Campo
                ApriDbSede.Stringa = C_Descrizione(F)
            End If

            ApriDbSede.Stringa = C_Descrizione(F)
            If Valore Like "*<Quantita>*</Quantita>*" Then C_Quantita(F) = Replace(Campo, ".", ",")
            If Valore Like "*<PrezzoUnitario>*</PrezzoUnitario>*" Then C_PrezzoUnitario(F) = Replace(Campo, ".", ",")
            If Valore Like "*<PrezzoTotale>*</PrezzoTotale>*" Then
                C_PrezzoTotale(F) = Replace(Campo, ".", ",")
                ApriDbSede.Stringa = C_PrezzoTotale(F)
            End If

            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>*" Then C_AliquotaIVA(F) = Replace(Campo, ".", ",")
            If Valore Like "*<Ritenuta>*</Ritenuta>*" Then C_ImpRF(F) = Campo
        End If

        ' Summary values go into arrays at index FI, one element per summary block.
        If FE_Piede = True Then
            If Valore Like "*<ImponibileImporto>*</ImponibileImporto>*" Then
                C_ImponibileImporto(FI) = Replace(Campo, ".", ",")
            End If
            If Valore Like "*<AliquotaIVA>*</AliquotaIVA>*" Then
                C_AliquotaIVAP(FI) = Replace(Campo, ".", ",")
            End If
            If Valore Like "*<Imposta>*</Imposta>*" Then
                C_Imposta(FI) = Replace(Campo, ".", ",")
            End If
            If Valore Like "*<EsigibilitaIVA>*</EsigibilitaIVA>*" Then
                C_EsigibilitaIVA(FI) = Campo
            End If
            If Valore Like "*<RiferimentoNormativo>*</RiferimentoNormativo>*" Then
                C_RiferimentoNormativo(FI) = Campo
            End If
        End If

        If Valore Like "*<CondizioniPagamento>*</CondizioniPagamento>*" Then C_CondizioniPagamento = Campo
        If Valore Like "*<ModalitaPagamento>*</ModalitaPagamento>*" Then C_ModalitaPagamento = Campo
        If Valore Like "*<DataScadenzaPagamento>*</DataScadenzaPagamento>*" Then C_DataScadenzaPagamento = Campo
        If Valore Like "*<ImportoPagamento>*</ImportoPagamento>*" Then C_ImportoPagamento = Replace(Campo, ".", ",")
        ' While no ImportoPagamento has been read, the payment amount copies the document total.
        ' Because this runs on every call, it follows the total once that line has been read.
        If IsNothing.IsNt(C_ImportoPagamento) Then
            C_ImportoPagamento = C_ImportoTotaleDocumento
        End If
        If Valore Like "*<IBAN>*</IBAN>*" Then C_IBAN = Campo
    End Function
#End Region
End Class
