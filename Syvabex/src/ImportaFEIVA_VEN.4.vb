' Turns an imported electronic invoice, stored as text rows in a table named per PC, into one XML
' element per row, then parses those rows into per-line arrays and section flags. RiletturaXML
' finds the header tag, splits the text at every "><" boundary into a second table, and drops the
' original table. It then renames the second table to the original name and strips any character
' outside a fixed whitelist. LeggiFE must run after that rewrite, since it reads the renamed table
' row by row. The recordsets rrcd0 and rrcd1, the connection cn and the name NomePc are shared
' with the rest of the class.
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form


    Public Sub RiletturaXML()

        NomeTabella = "FatturaEl_" & NomePc

        With rrcd0
            .Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Stringa = .Fields("testo").Value
            ' A metadata file rather than an invoice is left untouched: the recordset is closed
            ' and nothing is split, renamed or parsed.
            If Stringa Like "<ns3:FileMetadati xmlns:ns2=*" Then
                .Close()
                Exit Sub
            End If

            rrcd1.Open("RIFatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' From here on any error shows its message and execution continues with the next
            ' statement.
            On Error GoTo errore

            Dim L, p As Integer
            Dim s As String

            Stringa = .Fields("testo").Value
            Do Until .EOF
                If .EOF Then GoTo fineLettura ' assicuriamoci di non essere a End-Of-File

                Stringa = .Fields("Testo").Value
                L = Len(Stringa)


Check1:
                Stringa = .Fields("Testo").Value
                L = Len(Stringa)

                ' Rows are skipped until one contains the header opening tag; if the table runs
                ' out first, control goes straight to the table swap.
                p = InStr(1, Stringa, "<FatturaElettronicaHeader>")
                If p = 0 Then
                    .MoveNext()
                    If .EOF Then GoTo fineLettura
                    GoTo Check1
                End If

                ' Keeps the text from the tag onward, e.g. tag at p=5 in a 100-character row keeps
                ' the last 96 characters.
                Stringa = VB.Right(Stringa, L - p + 1)

                L = Len(Stringa)

                p = InStr(1, Stringa, ">")
                s = VB.Left(Stringa, p)


                rrcd1.AddNew()
                rrcd1.Fields("Testo").Value = Trim(s)
                rrcd1.Update()

                ' Each pass cuts one element ending at ">": for "<A><B>x</B>" p=3, s="<A>" and the
                ' rest becomes "<B>x</B>".
                Do While p <> 0
                    L = Len(Stringa)

                    p = InStr(1, Stringa, "><")
                    s = VB.Left(Stringa, p)

                    Stringa = VB.Right(Stringa, L - p)

                    L = Len(Stringa)
                    rrcd1.AddNew()
                    rrcd1.Fields("Testo").Value = Trim(s)
                    rrcd1.Update()

                    ' Closing the body ends the whole scan, so later rows of the source table are
                    ' never read.
                    If s Like "</FatturaElettronicaBody>" Then GoTo fineLettura
                Loop

                If .EOF Then GoTo fineLettura ' assicuriamoci di non essere a End-Of-File
                .MoveNext()
            Loop
            .Close()
            rrcd1.Close()
        End With

fineLettura:
        Close_rrcd()
        ' Brackets and quotes in NomePc are doubled so the name stays valid as a bracketed
        ' identifier and as a string literal.
        sql = "DROP TABLE [FatturaEl_" & Replace(NomePc, "]", "]]") & "]"
        cn.Execute(sql)
        sql = "EXECUTE sp_rename N'RIFatturaEl_" & Replace(NomePc, "'", "''") & "', N'FatturaEl_" & Replace(NomePc, "'", "''") & "', 'OBJECT'"
        cn.Execute(sql)


        With rrcd1
            .Open("FatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Whitelist of allowed characters; each character is tested in lower case, so
            ' upper-case letters also pass.
            Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@"""
            Do Until .EOF
                Dim S1 As String = .Fields("testo").Value

                Dim ss As String = ""
                Dim A As String
                Dim P1 As Integer
                ' Rebuilds each row from the characters found in the whitelist; tabs and any other
                ' characters are dropped.
                For i = 1 To Len(S1)
                    A = Mid(S1, i, 1)
                    P1 = InStr(1, Stringa, LCase(A))
                    If P1 <> 0 Then
                        ss = ss & A
                    End If
                Next
                .Fields("testo").Value = ss
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With

        ' These steps run in this order after the table swap, so each works on the split and
        ' filtered rows.
        LeggiFE()

        SalvaRighe()

        RidimensionaIntestazione()

        RidimensionaDettaglio()

        RidimensionaPiede()

        RidimensionaXML()
        DCProgetti.Focus()

        FineImport()
        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub LeggiFE()
        ' Resets the line index and shrinks the detail arrays to element 0 before a new parse.
        F = 0

        ReDim C_NumeroLinea(F)
        ReDim C_Descrizione(F)
        ReDim C_Quantita(F)
        ReDim C_PrezzoUnitario(F)
        ReDim C_PrezzoTotale(F)
        ReDim C_AliquotaIVA(F)

        ' Section flags record which XML section the current row lies in; all start False.
        FE_Header = False
        FE_IdInvia = False
        FE_For1 = False
        FE_Cliente = False

        FE_DatiGen = False
        FE_Corpo = False
        FE_Piede = False
        FE_Piede = False
        FE_RitFisc = False
        FE_Cassa = False

        FI = 0
        F = 0

        Dim S As String

        With rrcd0

            sql = "SELECT * from [FatturaEl_" & Replace(NomePc, "]", "]]") & "]"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                S = .Fields("Testo").Value
                S = Trim(S)
                S = Replace(S, vbTab, "")
                C_Riga = .Fields("ID").Value

                If S Like "*<DatiRitenuta>*" Then FE_RitFisc = True
                If S Like "*</DatiRitenuta>*" Then FE_RitFisc = False
                If S Like "*<DatiCassaPrevidenziale>*" Then FE_Cassa = True
                If S Like "*</DatiCassaPrevidenziale>*" Then FE_Cassa = False


                ' Closing tags are tested before opening tags, so a row holding both the opening
                ' and closing tag of a general or body section leaves its flag set.
                If S Like "*</FatturaElettronicaHeader>*" Then FE_Header = False
                If S Like "*</IdTrasmittente>*" Then FE_IdInvia = False
                If S Like "*</CedentePrestatore>*" Then FE_For1 = False
                If S Like "*</CessionarioCommittente>*" Then FE_Cliente = False

                If S Like "*</DatiGenerali>*" Then FE_DatiGen = False
                If S Like "*</DettaglioLinee>*" Then FE_Corpo = False
                If S Like "*</DatiRiepilogo>*" Then FE_Piede = False


                If S Like "*<FatturaElettronicaHeader>*" Then FE_Header = True
                If S Like "*<IdTrasmittente>*" Then FE_IdInvia = True

                If S Like "*<CedentePrestatore>*" Then FE_For1 = True
                ' Supplier and customer closings are rechecked after their openings, so a one-row
                ' section ends with its flag cleared.
                If S Like "*</CedentePrestatore>*" Then FE_For1 = False

                If S Like "*<CessionarioCommittente>*" Then FE_Cliente = True
                If S Like "*</CessionarioCommittente>*" Then FE_Cliente = False


                If S Like "*<DatiGenerali>*" Then FE_DatiGen = True
                ' The second pattern has no wildcards and so matches only a row that is exactly
                ' that tag.
                If S Like "*<DettaglioLinee>*" Or S Like "<DatiBeniServizi>" Then FE_Corpo = True

                If FE_Corpo Then
                    If S Like "*<NumeroLinea>*</NumeroLinea>*" Then
                        Dim N As Integer = -1
                        If S Like "*<NumeroLinea>*</NumeroLinea>*" Then
                            Dim P, P1 As Integer
                            ' Example "<NumeroLinea>3</NumeroLinea>": ">" is at 13, "</" at 15, so
                            ' Mid(S, 14, 1) gives 3.
                            P = InStr(1, S, "<NumeroLinea>")
                            P = InStr(P, S, ">")


                            P1 = InStr(P, S, "</")
                            N = CInt(Mid(S, P + 1, P1 - P - 1))

                        End If

                        ' Only line numbers from 0 to the row count are accepted; arrays grow to N
                        ' so each line number is its own index.
                        If N >= 0 AndAlso N <= .RecordCount Then
                            F = N

                            ReDim Preserve C_NumeroLinea(F)
                            ReDim Preserve C_Descrizione(F)
                            ReDim Preserve C_Quantita(F)
                            ReDim Preserve C_PrezzoUnitario(F)
                            ReDim Preserve C_PrezzoTotale(F)
                            ReDim Preserve C_AliquotaIVA(F)

                            ReDim Preserve C_AliquotaIVAP(F)
                            ReDim Preserve C_ImponibileImporto(F)
                            ReDim Preserve C_Imposta(F)

                            ReDim Preserve C_EsigibilitaIVA(F)
                            ReDim Preserve C_RiferimentoNormativo(F)


                            C_NumeroLinea(F) = F
                            C_AliquotaIVAP(F) = 0
                            C_ImponibileImporto(F) = 0
                            C_Imposta(F) = 0

                            C_EsigibilitaIVA(F) = ""
                            C_RiferimentoNormativo(F) = ""

                            C_ImpRF(F) = ""
                        End If
                    End If
                End If


                'CODICE DI COMODO PER LEGGERE FE
                If FE_Piede And S Like "*<DatiRiepilogo>*" Then FE_Piede = True
                ' FI counts summary blocks, one per opening tag.
                If S Like "*<DatiRiepilogo>*" Then
                    FE_Piede = True
                    FI = FI + 1

                End If


                ' Inside the customer section the supplier flag is forced off.
                If FE_Cliente Then
                    FE_For1 = False
                End If
                On Error Resume Next
                Stringa = SotituisciDes(S, C_Riga)
                ' The trimmed, tab-free text is written back to the row.
                .Fields("Testo").Value = S
                S = ""

                C_Riga = 0
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With

    End Sub

End Class
