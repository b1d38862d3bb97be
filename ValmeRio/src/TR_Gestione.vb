''' <summary>
''' Parses fixed-width bank statement lines one at a time and loads their fields into shared
''' RH-prefixed variables, grouping detail lines into records by the progressive number at position
''' 4. Leggi_TrTipoRigaRH is the per-line entry point. It classifies the line with TR_TipoRiga and
''' reads its number with TR_NumeroProgr. When that number changes, or an EF or EP line arrives, it
''' saves the pending record and then clears the fields with AzzeraRH. Mem_rec carries the pending
''' record's number between calls, and TipoLista carries the list type set by TR_TipoRiga, so lines
''' must be fed in file order.
''' </summary>
Module Tr_Gestione

    ''' <summary>
    ''' Progressive number of the record being filled; 0 means nothing is pending, so nothing is
    ''' saved.
    ''' </summary>
    Public Mem_rec As Integer = 0

    ''' <summary>
    ''' Returns the two-character code at positions 2–3, lengthened for 61 and some 63 lines so that
    ''' the caller can pick a branch with a single string comparison.
    ''' </summary>
    Function TR_TipoRiga(ByVal Stringa As String) As String
        ' A failing statement is skipped, and the function returns whatever was assigned up to
        ' that point.
        On Error Resume Next
        If IsNt(Stringa) Then Return "Error"
        TR_TipoRiga = Mid(Stringa, 2, 2)

        ' TipoLista keeps its value across calls, so a header line decides how TR_NumeroProgr
        ' reads every line that follows it.
        If TR_TipoRiga = "EC" Then
            TipoLista = TR_TipoRiga
        ElseIf TR_TipoRiga = "RH" Then
            TipoLista = TR_TipoRiga
        End If

        If TR_TipoRiga = "61" Then
            ' Appends the five characters at 29–33; for example, "61" followed by "93011" gives
            ' "6193011", which Leggi_TrTipoRigaRH tests for.
            TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 29, 5)
        End If
        If TR_TipoRiga = "63" Then
            ' Only the nine qualifiers listed are appended; a 63 line with any other text at 14–16
            ' stays plain "63" and is treated as free text.
            If Mid(Stringa, 14, 3) = "KKK" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "YYY" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "YY2" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "ZZ1" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "ZZ2" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "ZZ3" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "ID1" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "RI1" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
            If Mid(Stringa, 14, 3) = "RI2" Then
                TR_TipoRiga = TR_TipoRiga & Mid(Stringa, 14, 3)
            End If
        End If
    End Function
    Function TR_NumeroProgr(ByVal Stringa As String) As String
        On Error Resume Next
        If IsNt(Stringa) Then Return "Error"
        ' Reads 7 characters by default and 10 after an EC header, but a 64 line always yields 7,
        ' even inside an EC list.
        TR_NumeroProgr = Mid(Stringa, 4, 7)
        If TipoLista = "EC" Then TR_NumeroProgr = Mid(Stringa, 4, 10)
        If Mid(Stringa, 2, 2) = "64" Then TR_NumeroProgr = Mid(Stringa, 4, 7)

    End Function
    Sub Leggi_TrTipoRigaRH(ByVal Stringa As String)
        Dim NRigaMem1 As Integer
        Dim Tipori As String = TR_TipoRiga(Stringa)

        ' And binds tighter than Or, so the list of excluded codes decides entry; 61 lines arrive
        ' as seven-character codes such as "6193011", so they still enter this block.
        If Tipori <> "RH" And Tipori <> "EC" And Tipori <> "EP" And Tipori <> "EF" And Tipori <> "61" Or Tipori = "64" Then

            ' qui metto l'if per eseguire salvataggio e azzeramento record svuotando i campi

            If Tipori Like "61*" = False Then NRigaMem1 = TR_NumeroProgr(Stringa)
            If Mem_rec <> NRigaMem1 Then
                'se numero cambia salva
                If Mem_rec <> 0 Then
                    ' The record is saved before it is cleared; swapping these two calls would
                    ' save empty fields.
                    SalvaRecordRH()
                    AzzeraRH()
                End If
                Mem_rec = NRigaMem1
            End If
        End If

        'apertura lista con riga solo RH
        If Tipori = "EF" Then
            ' An EF line flushes whatever record is still pending.
            If Mem_rec <> 0 Then
                SalvaRecordRH()
                AzzeraRH()
            End If
            Mem_rec = 0
            NRigaMem1 = 0
        End If
        'apertura lista con riga solo EP
        If Tipori = "EP" Then
            ' An EP line saves through SalvaRecordRP instead, but clears the same fields.
            If Mem_rec <> 0 Then
                SalvaRecordRP()
                AzzeraRH()
            End If
            Mem_rec = 0
            NRigaMem1 = 0
        End If

        If Tipori = "Error" Then Exit Sub

        If Tipori = "RH" Then
            ' Header layout: characters 4–8 are the sender, 9–13 the receiver, 14–19 a date split
            ' into pairs with slashes, and 20–39 the name.
            RHAbiMittente = Mid(Stringa, 4, 5)
            RHSiaRicevente = Mid(Stringa, 9, 5)
            Dim ABD As String = Mid(Stringa, 14, 6)
            RHDataDoc = Mid(Stringa, 14, 2) & "/" & Mid(Stringa, 16, 2) & "/" & Mid(Stringa, 18, 2)
            RHNomeDoc = Mid(Stringa, 20, 20)
            NRigaMem1 = 0
        End If

        If Tipori = "EC" Then
            RHAbiMittente = Mid(Stringa, 4, 5)
            RHSiaRicevente = Mid(Stringa, 9, 5)
            Dim ABD As String = Mid(Stringa, 14, 6)
            RHDataDoc = Mid(Stringa, 14, 2) & "/" & Mid(Stringa, 16, 2) & "/" & Mid(Stringa, 18, 2)
            RHNomeDoc = Mid(Stringa, 20, 20)
            NRigaMem1 = 0
        End If

        If Tipori = "EF" Then
            ' These counters are set after the flush above, so the AzzeraRH call there does not
            ' zero them.
            RHNrRendzioniEF = Mid(Stringa, 46, 7)
            RHNrRcdEF = Mid(Stringa, 83, 7)
            Mem_rec = 0
            NRigaMem1 = 0
        End If

        If Tipori Like "61*" Then
            RecuperoRH = False
            ' RecuperoRH is true only when characters 29–33 made the code exactly "6193011".
            If Tipori Like "6193011" Then RecuperoRH = True
            RHNumeroProgr = Mid(Stringa, 4, 7)
            RHDescrizioneTipoConto = Mid(Stringa, 34, 16)
            RHCheckIban = Mid(Stringa, 102, 2)
            RHIBANMio = Mid(Stringa, 52, 23)
            RHIsoValuta = Mid(Stringa, 75, 3)
            RHDataContab61 = Mid(Stringa, 78, 2) & "/" & Mid(Stringa, 80, 2) & "/" & Mid(Stringa, 82, 2)
            ' Gives the order date a default, which a later 63YYY line with a non-blank date can
            ' replace.
            RHDataOrdine = RHDataContab61
            RHSegno61 = Mid(Stringa, 84, 1)
            RHSaldoInit61 = Mid(Stringa, 85, 15)
        End If

        If Tipori = "62" Then
            ' Each 62 line overwrites the movement fields; those fields persist only until the
            ' next flush.
            RHProgrMovimento = Mid(Stringa, 11, 3)
            RHDataValuta = Mid(Stringa, 14, 2) & "/" & Mid(Stringa, 16, 2) & "/" & Mid(Stringa, 18, 2)
            RHDataContab = Mid(Stringa, 20, 2) & "/" & Mid(Stringa, 22, 2) & "/" & Mid(Stringa, 24, 2)
            RHSegnoMov = Mid(Stringa, 26, 1)
            RHImporto = Mid(Stringa, 27, 15)
            RHCausaleCBI62 = Mid(Stringa, 42, 2)
            RHCausaleBanca62 = Mid(Stringa, 44, 2)
            RHNumAssegno = Mid(Stringa, 46, 16)
            RHCroCriBanca62 = Mid(Stringa, 62, 16)
            RHRifCliente62 = Mid(Stringa, 78, 9)
            RHDescrMovCliente62 = Mid(Stringa, 87, 34)
        End If

        If Tipori = "63" Then
            ' Plain 63 lines build up text, so several consecutive lines join into one string
            ' until AzzeraRH empties it.
            RHTesto63 &= Mid(Stringa, 14, 107)
        End If

        If Tipori = "63KKK" Then
            RHIbanCParte = Mid(Stringa, 17, 23)
        End If

        If Tipori = "63YYY" Then
            ' A blank date field skips the whole line, so the default order date from the 61 line
            ' is kept.
            If Mid(Stringa, 17, 8) <> "        " Then
                RHDataOrdine = Mid(Stringa, 17, 2) & "/" & Mid(Stringa, 19, 2) & "/" & Mid(Stringa, 21, 4)
                RHCFiscOrdinante = Mid(Stringa, 25, 16)
                RHDatiOrdinante = Mid(Stringa, 41, 40)
                RHLocalitaOrdinante = Mid(Stringa, 81, 40)
            End If
        End If

        If Tipori = "63YY2" Then
            RHIndirizzoOrdinante = Mid(Stringa, 17, 50)
            RHIBANOrdinante = Mid(Stringa, 67, 34)
        End If

        If Tipori = "63ZZ1" Then
            RHImportoTot = Mid(Stringa, 17, 18)
            RHCodiceValOR = Mid(Stringa, 35, 3)
            RHImportoRegolato = Mid(Stringa, 38, 18)
            RHCodiceValPrec = Mid(Stringa, 56, 3)
            RHImportoNegoziato = Mid(Stringa, 59, 18)
            RHCodiceValNegoziata = Mid(Stringa, 77, 3)
            RHTassoCambio = Mid(Stringa, 80, 12)
            RHCommissioni = Mid(Stringa, 92, 13)
            RHSpese = Mid(Stringa, 105, 13)
            RHCodPaeseProvenienza = Mid(Stringa, 118, 3)
        End If

        If Tipori = "63ZZ2" Then
            RHOrdinantePag63_E2 = Mid(Stringa, 17, 104)
        End If

        If Tipori = "63ZZ3" Then
            RHBeneficiaro = Mid(Stringa, 17, 50)
            RHWhyPag = Mid(Stringa, 67, 54)
        End If

        If Tipori = "63ID1" Then
            RHIdMessaggio_63 = Mid(Stringa, 17, 35)
            RHIdEtoE_63 = Mid(Stringa, 52, 35)
        End If

        If Tipori = "63RI1" Then
            RHInfo63 = Mid(Stringa, 17, 104)
        End If

        If Tipori = "63RI2" Then
            ' Appends to the text that 63RI1 assigned, so an RI1 line must come before its RI2
            ' line.
            RHInfo63 &= Mid(Stringa, 17, 36)
        End If

        If Tipori = "64" Then
            Dim axxretr As Date = Mid(Stringa, 14, 2) & "/" & Mid(Stringa, 16, 2) & "/" & Mid(Stringa, 18, 2)
            Dim sxxretr As String = RHDataContab61
            ' The 64 line writes straight to the ImportaBancheRH form, and the date shown there is
            ' the one stored from the 61 line.
            ImportaBancheRH.DataContab.Text = sxxretr
            ImportaBancheRH.Segno64.Text = Mid(Stringa, 20, 1)
            Dim sxxx As Decimal = CDec(Mid(Stringa, 21, 15))
            ImportaBancheRH.SaldoContGG64.Text = FormatNumber(sxxx, 2)
            ImportaBancheRH.SegnoSLiquido64.Text = Mid(Stringa, 36, 1)
            ' When the available balance is blank, the control keeps whatever text it already had.
            If Mid(Stringa, 37, 15) = "               " Then
            Else
                sxxx = CDec(Mid(Stringa, 37, 15))
                ImportaBancheRH.SaldoLiquido64.Text = FormatNumber(sxxx, 2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only the per-record fields. The header fields, RHIBANMio, RHCheckIban, RHNumeroProgr,
    ''' RHDataContab61, RHDataOrdine, RHDataValuta, RHDataContab and RecuperoRH keep their values
    ''' into the next record.
    ''' </summary>
    Sub AzzeraRH()
        RHNrRendzioniEF = 0
        RHNrRcdEF = 0

        RHDescrizioneTipoConto = ""
        RHIsoValuta = ""
        RHSegno61 = ""
        RHSaldoInit61 = 0

        RHProgrMovimento = ""
        RHSegnoMov = ""
        RHImporto = 0
        RHCausaleCBI62 = ""
        RHCausaleBanca62 = ""
        RHNumAssegno = ""
        RHCroCriBanca62 = ""
        RHRifCliente62 = ""
        RHDescrMovCliente62 = ""

        RHIbanCParte = ""

        RHCFiscOrdinante = ""
        RHDatiOrdinante = ""
        RHLocalitaOrdinante = ""
        RHIndirizzoOrdinante = ""
        RHIBANOrdinante = ""

        RHImportoTot = 0
        RHCodiceValOR = ""
        RHImportoRegolato = 0
        RHCodiceValPrec = ""
        RHImportoNegoziato = 0
        RHCodiceValNegoziata = ""
        RHTassoCambio = 0
        RHCommissioni = 0
        RHSpese = 0
        RHCodPaeseProvenienza = ""

        RHOrdinantePag63_E2 = ""
        RHBeneficiaro = ""
        RHWhyPag = ""
        RHTesto63 = ""

        RHIdMessaggio_63 = ""
        RHIdEtoE_63 = ""
        RHInfo63 = ""
    End Sub
End Module
