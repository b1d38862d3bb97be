' Turns module-level record buffers into text lines and sends each line to two places: the RibaT
' writer and a new row of the rrcd7 recordset. AggiungiElenco picks one of four buffers (RTOR,
' RCodaR, RtCliR, Riep1R) by a text key, joins its fields in a fixed order, writes the result and
' then stores up to 1798 characters of it in the Testo field. CaricaRiepilogoClienti and
' CaricaRiepilogoFornitori fill the shared Riep1R buffer from a count passed by the caller and
' from the module totals (TotImp, TotIva, TotNimp, TotEs and their Ap counterparts), then call
' AggiungiElenco with "Riep1". RibaT and rrcd7 must be open, and the totals loaded, before these
' routines run; the other three buffers are used exactly as they stand when their key is passed.
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Management


Partial Module ElenchiIva

#Region " Filtro partite IVA "

#End Region

    ''' <summary>
    ''' Builds one output line from the buffer named by Quale and emits it. Each field becomes text
    ''' through New String and is appended in statement order, so the order of the statements is the
    ''' layout of the line: moving or dropping one shifts every later field. A key other than the
    ''' four handled ones leaves Riga empty and writes nothing to RibaT. It still appends a row with
    ''' an empty Testo, because the recordset step comes after the Select. Riga is not declared in
    ''' this method, so it still holds the last line built after the call.
    ''' </summary>
    Public Sub AggiungiElenco(ByRef Quale As String)

        ' Cleared first so that an unmatched key cannot carry the previous line into the new
        ' recordset row.
        Riga = ""

        Select Case Quale

            ' RTOR and RCodaR are joined the same way, fields R1 to R26 in that order.
            Case "RTO"
                With RTOR
                    Riga = New String(.R1)
                    Riga = Riga + New String(.R2)
                    Riga = Riga + New String(.R3)
                    Riga = Riga + New String(.R4)
                    Riga = Riga + New String(.R5)
                    Riga = Riga + New String(.R6)
                    Riga = Riga + New String(.R7)
                    Riga = Riga + New String(.R8)
                    Riga = Riga + New String(.R9)
                    Riga = Riga + New String(.R10)
                    Riga = Riga + New String(.R11)
                    Riga = Riga + New String(.R12)
                    Riga = Riga + New String(.R13)
                    Riga = Riga + New String(.R14)
                    Riga = Riga + New String(.R15)
                    Riga = Riga + New String(.R16)
                    Riga = Riga + New String(.R17)
                    Riga = Riga + New String(.R18)
                    Riga = Riga + New String(.R19)
                    Riga = Riga + New String(.R20)
                    Riga = Riga + New String(.R21)
                    Riga = Riga + New String(.R22)
                    Riga = Riga + New String(.R23)
                    Riga = Riga + New String(.R24)
                    Riga = Riga + New String(.R25)
                    Riga = Riga + New String(.R26)

                    ' The line reaches RibaT before the recordset insert, so a failure while
                    ' saving the row does not undo what was already written.
                    RibaT.Write(Riga)

                End With


            Case "RCoda"
                With RCodaR
                    Riga = New String(.R1)
                    Riga = Riga + New String(.R2)
                    Riga = Riga + New String(.R3)
                    Riga = Riga + New String(.R4)
                    Riga = Riga + New String(.R5)
                    Riga = Riga + New String(.R6)
                    Riga = Riga + New String(.R7)
                    Riga = Riga + New String(.R8)
                    Riga = Riga + New String(.R9)
                    Riga = Riga + New String(.R10)
                    Riga = Riga + New String(.R11)
                    Riga = Riga + New String(.R12)
                    Riga = Riga + New String(.R13)
                    Riga = Riga + New String(.R14)
                    Riga = Riga + New String(.R15)
                    Riga = Riga + New String(.R16)
                    Riga = Riga + New String(.R17)
                    Riga = Riga + New String(.R18)
                    Riga = Riga + New String(.R19)
                    Riga = Riga + New String(.R20)
                    Riga = Riga + New String(.R21)
                    Riga = Riga + New String(.R22)
                    Riga = Riga + New String(.R23)
                    Riga = Riga + New String(.R24)
                    Riga = Riga + New String(.R25)
                    Riga = Riga + New String(.R26)

                    RibaT.Write(Riga)

                End With


            ' RtCliR is the widest buffer, with 144 fields. It is joined as RC0, then the pairs
            ' RCn1 and RCn2 for n from 1 to 70, then RCFille, RCCont and RCLF. A new pair for n =
            ' 71 would need both statements between RC702 and RCFille to keep this pattern.
            Case "RtCli"
                With RtCliR
                    Riga = New String(.RC0)
                    Riga = Riga + New String(.RC11)
                    Riga = Riga + New String(.RC12)
                    Riga = Riga + New String(.RC21)
                    Riga = Riga + New String(.RC22)
                    Riga = Riga + New String(.RC31)
                    Riga = Riga + New String(.RC32)
                    Riga = Riga + New String(.RC41)
                    Riga = Riga + New String(.RC42)
                    Riga = Riga + New String(.RC51)
                    Riga = Riga + New String(.RC52)
                    Riga = Riga + New String(.RC61)
                    Riga = Riga + New String(.RC62)
                    Riga = Riga + New String(.RC71)
                    Riga = Riga + New String(.RC72)
                    Riga = Riga + New String(.RC81)
                    Riga = Riga + New String(.RC82)
                    Riga = Riga + New String(.RC91)
                    Riga = Riga + New String(.RC92)
                    Riga = Riga + New String(.RC101)
                    Riga = Riga + New String(.RC102)
                    Riga = Riga + New String(.RC111)
                    Riga = Riga + New String(.RC112)
                    Riga = Riga + New String(.RC121)
                    Riga = Riga + New String(.RC122)
                    Riga = Riga + New String(.RC131)
                    Riga = Riga + New String(.RC132)
                    Riga = Riga + New String(.RC141)
                    Riga = Riga + New String(.RC142)
                    Riga = Riga + New String(.RC151)
                    Riga = Riga + New String(.RC152)
                    Riga = Riga + New String(.RC161)
                    Riga = Riga + New String(.RC162)
                    Riga = Riga + New String(.RC171)
                    Riga = Riga + New String(.RC172)
                    Riga = Riga + New String(.RC181)
                    Riga = Riga + New String(.RC182)
                    Riga = Riga + New String(.RC191)
                    Riga = Riga + New String(.RC192)
                    Riga = Riga + New String(.RC201)
                    Riga = Riga + New String(.RC202)
                    Riga = Riga + New String(.RC211)
                    Riga = Riga + New String(.RC212)
                    Riga = Riga + New String(.RC221)
                    Riga = Riga + New String(.RC222)
                    Riga = Riga + New String(.RC231)
                    Riga = Riga + New String(.RC232)
                    Riga = Riga + New String(.RC241)
                    Riga = Riga + New String(.RC242)
                    Riga = Riga + New String(.RC251)
                    Riga = Riga + New String(.RC252)
                    Riga = Riga + New String(.RC261)
                    Riga = Riga + New String(.RC262)
                    Riga = Riga + New String(.RC271)
                    Riga = Riga + New String(.RC272)
                    Riga = Riga + New String(.RC281)
                    Riga = Riga + New String(.RC282)
                    Riga = Riga + New String(.RC291)
                    Riga = Riga + New String(.RC292)
                    Riga = Riga + New String(.RC301)
                    Riga = Riga + New String(.RC302)
                    Riga = Riga + New String(.RC311)
                    Riga = Riga + New String(.RC312)
                    Riga = Riga + New String(.RC321)
                    Riga = Riga + New String(.RC322)
                    Riga = Riga + New String(.RC331)
                    Riga = Riga + New String(.RC332)
                    Riga = Riga + New String(.RC341)
                    Riga = Riga + New String(.RC342)
                    Riga = Riga + New String(.RC351)
                    Riga = Riga + New String(.RC352)
                    Riga = Riga + New String(.RC361)
                    Riga = Riga + New String(.RC362)
                    Riga = Riga + New String(.RC371)
                    Riga = Riga + New String(.RC372)
                    Riga = Riga + New String(.RC381)
                    Riga = Riga + New String(.RC382)
                    Riga = Riga + New String(.RC391)
                    Riga = Riga + New String(.RC392)
                    Riga = Riga + New String(.RC401)
                    Riga = Riga + New String(.RC402)
                    Riga = Riga + New String(.RC411)
                    Riga = Riga + New String(.RC412)
                    Riga = Riga + New String(.RC421)
                    Riga = Riga + New String(.RC422)
                    Riga = Riga + New String(.RC431)
                    Riga = Riga + New String(.RC432)
                    Riga = Riga + New String(.RC441)
                    Riga = Riga + New String(.RC442)
                    Riga = Riga + New String(.RC451)
                    Riga = Riga + New String(.RC452)
                    Riga = Riga + New String(.RC461)
                    Riga = Riga + New String(.RC462)
                    Riga = Riga + New String(.RC471)
                    Riga = Riga + New String(.RC472)
                    Riga = Riga + New String(.RC481)
                    Riga = Riga + New String(.RC482)
                    Riga = Riga + New String(.RC491)
                    Riga = Riga + New String(.RC492)
                    Riga = Riga + New String(.RC501)
                    Riga = Riga + New String(.RC502)
                    Riga = Riga + New String(.RC511)
                    Riga = Riga + New String(.RC512)
                    Riga = Riga + New String(.RC521)
                    Riga = Riga + New String(.RC522)
                    Riga = Riga + New String(.RC531)
                    Riga = Riga + New String(.RC532)
                    Riga = Riga + New String(.RC541)
                    Riga = Riga + New String(.RC542)
                    Riga = Riga + New String(.RC551)
                    Riga = Riga + New String(.RC552)
                    Riga = Riga + New String(.RC561)
                    Riga = Riga + New String(.RC562)
                    Riga = Riga + New String(.RC571)
                    Riga = Riga + New String(.RC572)
                    Riga = Riga + New String(.RC581)
                    Riga = Riga + New String(.RC582)
                    Riga = Riga + New String(.RC591)
                    Riga = Riga + New String(.RC592)
                    Riga = Riga + New String(.RC601)
                    Riga = Riga + New String(.RC602)
                    Riga = Riga + New String(.RC611)
                    Riga = Riga + New String(.RC612)
                    Riga = Riga + New String(.RC621)
                    Riga = Riga + New String(.RC622)
                    Riga = Riga + New String(.RC631)
                    Riga = Riga + New String(.RC632)
                    Riga = Riga + New String(.RC641)
                    Riga = Riga + New String(.RC642)
                    Riga = Riga + New String(.RC651)
                    Riga = Riga + New String(.RC652)
                    Riga = Riga + New String(.RC661)
                    Riga = Riga + New String(.RC662)
                    Riga = Riga + New String(.RC671)
                    Riga = Riga + New String(.RC672)
                    Riga = Riga + New String(.RC681)
                    Riga = Riga + New String(.RC682)
                    Riga = Riga + New String(.RC691)
                    Riga = Riga + New String(.RC692)
                    Riga = Riga + New String(.RC701)
                    Riga = Riga + New String(.RC702)
                    ' The three closing fields follow the last pair, and RCLF is the final text on
                    ' the line.
                    Riga = Riga + New String(.RCFille)
                    Riga = Riga + New String(.RCCont)
                    Riga = Riga + New String(.RCLF)

                    RibaT.Write(Riga)

                End With

            ' Riep1R is joined from R1 to R28. The two summary routines set R27 to "A" and R28 to
            ' vbCrLf, so a summary line ends with CR LF.
            Case "Riep1"
                With Riep1R
                    Riga = New String(.R1)
                    Riga = Riga + New String(.R2)
                    Riga = Riga + New String(.R3)
                    Riga = Riga + New String(.R4)
                    Riga = Riga + New String(.R5)
                    Riga = Riga + New String(.R6)
                    Riga = Riga + New String(.R7)
                    Riga = Riga + New String(.R8)
                    Riga = Riga + New String(.R9)
                    Riga = Riga + New String(.R10)
                    Riga = Riga + New String(.R11)
                    Riga = Riga + New String(.R12)
                    Riga = Riga + New String(.R13)
                    Riga = Riga + New String(.R14)
                    Riga = Riga + New String(.R15)
                    Riga = Riga + New String(.R16)
                    Riga = Riga + New String(.R17)
                    Riga = Riga + New String(.R18)
                    Riga = Riga + New String(.R19)
                    Riga = Riga + New String(.R20)
                    Riga = Riga + New String(.R21)
                    Riga = Riga + New String(.R22)
                    Riga = Riga + New String(.R23)
                    Riga = Riga + New String(.R24)
                    Riga = Riga + New String(.R25)
                    Riga = Riga + New String(.R26)
                    Riga = Riga + New String(.R27)
                    Riga = Riga + New String(.R28)

                    RibaT.Write(Riga)

                End With
        End Select

        ' *** 201912 CORRISPETTIVI ***
        ' Inserimento sulla tabella per la stampa SQL
        rrcd7.AddNew()
        ' Left keeps at most the first 1798 characters. A 2000-character line is saved as its
        ' first 1798, while RibaT receives all 2000. A shorter line is stored whole.
        rrcd7.Fields("Testo").Value = Left(Riga, 1798)
        ' The handler is switched on only after AddNew and the field assignment. Only a failure in
        ' Update, or later, reaches the label. An error in the two earlier calls is not handled
        ' here and passes to the caller.
        On Error GoTo errore_DAO_Rcocoda
        rrcd7.Update()

        Dim n As Double
        n = Len(rrcd7.Fields("Testo").Value)
        n = Len(Riga)

        Exit Sub

errore_DAO_Rcocoda:
        ' The error text is shown, and Resume Next continues with the statement after the one that
        ' failed. The method then runs on to Exit Sub without retrying the save.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Fills the customer side of the Riep1R summary and writes it. numero is the count in R2, and
    ''' R3 is fixed at 0. R4 to R7 and R9 to R12 take the current and Ap totals, with zeros in R8
    ''' and R13. Only R1 to R13, R27 and R28 are set. R14 to R26 keep whatever the shared buffer
    ''' already held, for example values left by an earlier CaricaRiepilogoFornitori call.
    ''' </summary>
    Sub CaricaRiepilogoClienti(ByRef numero As Double)

        With Riep1R
            .R1 = "3"
            ' CStr of a whole Double carries no decimal part: numero = 42 becomes "42".
            .R2 = CStr(numero) 'clienti
            .R3 = CStr(0) 'fornitori
            .R4 = CStr(TotImp)
            .R5 = CStr(TotIva)
            .R6 = CStr(TotNimp)
            .R7 = CStr(TotEs)
            .R8 = CStr(0)
            .R9 = CStr(TotImpAp)
            .R10 = CStr(TotIvaAp)
            .R11 = CStr(TotNimpAp)
            .R12 = CStr(TotEsAp)
            .R13 = CStr(0)

            ' Allineamento a destra dei campi numerici.

            .R2 = RSet(Replace(CStr(.R2), " ", ""), Len(CStr(.R2)))
            ' Each of these lines removes every space from the field text, inner ones included,
            ' and pads it back on the left to the field's own current length. If a field holds
            ' "42" followed by three spaces, five characters in all, the result is three spaces
            ' then "42". Text longer than that length would keep only its leftmost characters. The
            ' width always comes from the field itself, so these steps never change a field's
            ' length.
            .R3 = RSet(Replace(CStr(.R3), " ", ""), Len(CStr(.R3)))
            .R4 = RSet(Replace(CStr(.R4), " ", ""), Len(CStr(.R4)))
            .R5 = RSet(Replace(CStr(.R5), " ", ""), Len(CStr(.R5)))
            .R6 = RSet(Replace(CStr(.R6), " ", ""), Len(CStr(.R6)))
            .R7 = RSet(Replace(CStr(.R7), " ", ""), Len(CStr(.R7)))
            .R8 = RSet(Replace(CStr(.R8), " ", ""), Len(CStr(.R8)))
            .R9 = RSet(Replace(CStr(.R9), " ", ""), Len(CStr(.R9)))
            .R10 = RSet(Replace(CStr(.R10), " ", ""), Len(CStr(.R10)))
            .R11 = RSet(Replace(CStr(.R11), " ", ""), Len(CStr(.R11)))
            .R12 = RSet(Replace(CStr(.R12), " ", ""), Len(CStr(.R12)))
            .R13 = RSet(Replace(CStr(.R13), " ", ""), Len(CStr(.R13)))

            ' R27 and R28 close the line. R28 supplies the CR LF break, because AggiungiElenco
            ' adds no terminator of its own.
            .R27 = "A"
            .R28 = vbCrLf

            ' Called inside the With block. AggiungiElenco reads Riep1R directly, so the values
            ' just set here are the ones written and stored.
            AggiungiElenco("Riep1")

        End With


    End Sub

    ''' <summary>
    ''' Supplier counterpart of CaricaRiepilogoClienti. numero goes in R3 with R2 at 0, and the
    ''' totals go in R14 to R25 instead of R4 to R13. The supplier block has twelve fields, against
    ''' ten for customers, with zeros in R16, R19, R22 and R25. TotNimp and TotNimpAp therefore sit
    ''' one place later, after the zeros in R16 and R22. R4 to R13 and R26 are not set here and keep
    ''' their previous contents.
    ''' </summary>
    Sub CaricaRiepilogoFornitori(ByRef numero As Double)

        With Riep1R
            .R1 = "3"
            .R2 = CStr(0) 'clienti
            .R3 = CStr(numero) 'fornitori

            .R14 = CStr(TotImp)
            .R15 = CStr(TotIva)
            .R16 = CStr(0)
            .R17 = CStr(TotNimp)
            .R18 = CStr(TotEs)
            .R19 = CStr(0)
            .R20 = CStr(TotImpAp)
            .R21 = CStr(TotIvaAp)
            .R22 = CStr(0)
            .R23 = CStr(TotNimpAp)
            .R24 = CStr(TotEsAp)
            .R25 = CStr(0)

            ' Allineamento a destra dei campi numerici.

            .R2 = RSet(Replace(CStr(.R2), " ", ""), Len(CStr(.R2)))
            .R3 = RSet(Replace(CStr(.R3), " ", ""), Len(CStr(.R3)))

            ' R2 and R3 are realigned first, then R14 to R25, using the same strip-and-pad rule as
            ' the customer summary; R4 to R13 are left as they are.
            .R14 = RSet(Replace(CStr(.R14), " ", ""), Len(CStr(.R14)))
            .R15 = RSet(Replace(CStr(.R15), " ", ""), Len(CStr(.R15)))
            .R16 = RSet(Replace(CStr(.R16), " ", ""), Len(CStr(.R16)))
            .R17 = RSet(Replace(CStr(.R17), " ", ""), Len(CStr(.R17)))
            .R18 = RSet(Replace(CStr(.R18), " ", ""), Len(CStr(.R18)))
            .R19 = RSet(Replace(CStr(.R19), " ", ""), Len(CStr(.R19)))
            .R20 = RSet(Replace(CStr(.R20), " ", ""), Len(CStr(.R20)))
            .R21 = RSet(Replace(CStr(.R21), " ", ""), Len(CStr(.R21)))
            .R22 = RSet(Replace(CStr(.R22), " ", ""), Len(CStr(.R22)))
            .R23 = RSet(Replace(CStr(.R23), " ", ""), Len(CStr(.R23)))
            .R24 = RSet(Replace(CStr(.R24), " ", ""), Len(CStr(.R24)))
            .R25 = RSet(Replace(CStr(.R25), " ", ""), Len(CStr(.R25)))

            ' These are the same closing values as in the customer summary, so both kinds of
            ' summary line end alike.
            .R27 = "A"
            .R28 = vbCrLf

            ' Both summary routines produce the "Riep1" record. Calling them one after the other
            ' writes two lines and adds two rows, each built from the whole Riep1R buffer as it
            ' stands at that moment.
            AggiungiElenco("Riep1")

        End With


    End Sub

End Module
