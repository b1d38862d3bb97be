' Builds one fixed-width text record for a customer's VAT list export and passes it on by name.
' CaricaCliente takes the tax code and VAT number from the current row of rrcd1. It then makes two
' queries on ElencoClientiIvaAnno through the shared recordset rcdB: one for the given year and
' one for every other year. It rounds each amount, stores it in the record and adds it to
' module-level running totals. Finally it right-aligns the numeric fields, blanks the unused
' label/value pairs, adds filler and terminators, and calls AggiungiElenco.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.IO.Ports

Partial Module ElenchiIva


#Region "Export ASCII Anagrafica"


    ''' <summary>
    ''' Progressivo becomes the record's sequence field, while Anno and C_Contatto only filter the
    ''' two queries. rrcd1 must already be positioned on the customer's row, because its fields are
    ''' read directly.
    ''' </summary>
    Sub CaricaCliente(ByRef Progressivo As Double, ByRef Anno As Integer, ByRef C_Contatto As Double)

        ' Every assignment below goes into the single record RtCliR, which is complete only when
        ' AggiungiElenco is reached at the end.
        With RtCliR

            .RC0 = CStr(1)

            .RC11 = ("CL001001")
            ' The number is turned into text here and right-aligned in the padding step further
            ' down.
            .RC12 = CStr(Progressivo)

            .RC21 = ("CL002001")

            ' When the tax code is NULL, RC22 is left blank at its current length.
            If IsDBNull(rrcd1.Fields("Codicefiscale").Value) Then
                .RC22 = Space(Len(.RC22))
            Else
                .RC22 = rrcd1.Fields("Codicefiscale").Value
            End If

            .RC31 = ("CL003001")
            .RC32 = rrcd1.Fields("PartitaIva").Value

            ' This first query selects the rows for the requested year and this contact. The
            ' values are joined straight into the SQL text.
            Ssql = "select * FROM ElencoClientiIvaAnno where annofattura = " & Anno
            Ssql = Ssql & " and idcontatto = " & C_Contatto

            rcdB.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' Only the first row returned is read, since there is no MoveNext. Both branches set
            ' the same labels, so the record layout is identical whether or not data exists.
            If Not rcdB.EOF Then


                .RC41 = ("CL004001")
                .RC51 = ("CL004002")

                .RC61 = ("CL005001")

                .RC71 = ("CL006001")

                .RC81 = ("CL007001")

                .RC91 = ("CL008001")

                If Not IsDBNull(rcdB.Fields("TotaliImponibili").Value) Then

                    ' Math.Round with zero digits uses round-half-to-even, so 1234.5 gives 1234
                    ' and 1235.5 gives 1236. The same rounded value goes into the field and into
                    ' TotImp, so the running total matches the sum of the written figures.
                    .RC42 = Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)
                    ' TotImp, TotIva, TotNimp and TotEs carry over from call to call. Nothing here
                    ' resets them, so any reset has to happen outside this method.
                    TotImp = TotImp + Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)

                Else
                    .RC42 = CStr(0)
                End If

                If Not IsDBNull(rcdB.Fields("TotaleIva").Value) Then

                    .RC52 = Math.Round(rcdB.Fields("TotaleIva").Value, 0)

                    TotIva = TotIva + Math.Round(rcdB.Fields("TotaleIva").Value, 0)
                Else

                    .RC52 = CStr(0)
                End If

                ' nIMPONIBLIli


                If Not IsDBNull(rcdB.Fields("TotaliNonImponibili").Value) Then

                    .RC62 = Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)

                    TotNimp = TotNimp + Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)

                Else

                    .RC62 = CStr(0)
                End If

                'totale esenti
                If Not IsDBNull(rcdB.Fields("TotaliEsenti").Value) Then
                    .RC72 = Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)


                    TotEs = TotEs + Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)

                Else


                    .RC72 = CStr(0)
                End If


                ' RC82 is written as zero even when a current-year row exists.
                .RC82 = CStr(0)

            Else

                ' With no current-year row, every amount is written as zero and the running totals
                ' stay unchanged.
                .RC41 = ("CL004001")
                .RC51 = ("CL004002")

                .RC61 = ("CL005001")

                .RC71 = ("CL006001")

                .RC81 = ("CL007001")

                .RC42 = CStr(0)
                .RC52 = CStr(0)
                .RC62 = CStr(0)
                .RC72 = CStr(0)
                .RC82 = CStr(0)
                .RC91 = ("CL008001")
            End If

            ' rcdB is shared by both queries, so it has to be closed before it is opened again
            ' with the second statement.
            rcdB.Close()

            ' This second query takes the same contact's rows from every year except Anno. Again
            ' only its first row is read.
            Ssql = "select * FROM ElencoClientiIvaAnno where not annofattura = " & Anno
            Ssql = Ssql & " and idcontatto = " & C_Contatto

            rcdB.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' When there are no other-year rows, the RC92 to RC132 fields are written as zero
            ' with their CL labels.
            If Not rcdB.EOF Then


                .RC101 = ("CL008002")
                .RC111 = ("CL009001")

                .RC121 = ("CL010001")

                .RC131 = ("CL011001")

                If Not IsDBNull(rcdB.Fields("TotaliImponibili").Value) Then


                    .RC92 = Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)

                    ' Other-year amounts go into the separate Ap totals, so they never mix with
                    ' the current-year ones.
                    TotImpAp = TotImpAp + Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)

                Else

                    .RC92 = CStr(0)
                End If


                If Not IsDBNull(rcdB.Fields("TotaleIva").Value) Then

                    .RC102 = Math.Round(rcdB.Fields("TotaleIva").Value, 0)

                    TotIvaAp = TotIvaAp + Math.Round(rcdB.Fields("TotaleIva").Value, 0)

                Else

                    .RC102 = CStr(0)
                End If



                ' nIMPONIBLIli


                If Not IsDBNull(rcdB.Fields("TotaliNonImponibili").Value) Then

                    .RC112 = Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)

                    TotNimpAp = TotNimpAp + Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)

                Else

                    .RC112 = CStr(0)
                End If


                'totale esenti
                If Not IsDBNull(rcdB.Fields("TotaliEsenti").Value) Then

                    .RC122 = Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)

                    TotEsAp = TotEsAp + Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)

                Else


                    .RC122 = CStr(0)
                End If


                .RC132 = CStr(0)

            Else

                .RC101 = ("CL008002")
                .RC111 = ("CL009001")

                .RC121 = ("CL010001")

                .RC131 = ("CL011001")

                .RC92 = CStr(0)
                .RC102 = CStr(0)
                .RC112 = CStr(0)
                .RC122 = CStr(0)
                .RC132 = CStr(0)
            End If

            rcdB.Close()

            ' Removing spaces and re-padding to the field's current length moves the digits to the
            ' right. For example, a field holding "125" followed by five spaces (8 characters)
            ' becomes five spaces followed by "125". Any space inside the value is removed too.
            .RC12 = RSet(Replace(.RC12, " ", ""), Len(.RC12))
            .RC42 = RSet(Replace(.RC42, " ", ""), Len(.RC42))
            .RC52 = RSet(Replace(.RC52, " ", ""), Len(.RC52))
            .RC62 = RSet(Replace(.RC62, " ", ""), Len(.RC62))
            .RC72 = RSet(Replace(.RC72, " ", ""), Len(.RC72))
            .RC82 = RSet(Replace(.RC82, " ", ""), Len(.RC82))

            .RC92 = RSet(Replace(.RC92, " ", ""), Len(.RC92))
            .RC102 = RSet(Replace(.RC102, " ", ""), Len(.RC102))
            .RC112 = RSet(Replace(.RC112, " ", ""), Len(.RC112))
            .RC122 = RSet(Replace(.RC122, " ", ""), Len(.RC122))
            .RC132 = RSet(Replace(.RC132, " ", ""), Len(.RC132))


            ' The pairs from RC14x to RC70x are unused, and each gets an 8-space label and a
            ' 16-space value. This keeps the record's width and column positions fixed whatever
            ' the data.
            .RC141 = (Space(8))
            .RC142 = (Space(16))


            .RC151 = (Space(8))
            .RC152 = (Space(16))

            .RC161 = (Space(8))
            .RC162 = (Space(16))

            .RC171 = (Space(8))
            .RC172 = (Space(16))

            .RC181 = (Space(8))
            .RC182 = (Space(16))

            .RC191 = (Space(8))
            .RC192 = (Space(16))

            .RC201 = (Space(8))
            .RC202 = (Space(16))

            .RC211 = (Space(8))
            .RC212 = (Space(16))

            .RC221 = (Space(8))
            .RC222 = (Space(16))

            .RC231 = (Space(8))
            .RC232 = (Space(16))

            .RC241 = (Space(8))
            .RC242 = (Space(16))


            .RC251 = (Space(8))
            .RC252 = (Space(16))


            .RC261 = (Space(8))
            .RC262 = (Space(16))


            .RC271 = (Space(8))
            .RC272 = (Space(16))


            .RC281 = (Space(8))
            .RC282 = (Space(16))


            .RC291 = (Space(8))
            .RC292 = (Space(16))


            .RC301 = (Space(8))
            .RC302 = (Space(16))


            .RC311 = (Space(8))
            .RC312 = (Space(16))


            .RC321 = (Space(8))
            .RC322 = (Space(16))


            .RC331 = (Space(8))
            .RC332 = (Space(16))


            .RC341 = (Space(8))
            .RC342 = (Space(16))


            .RC351 = (Space(8))
            .RC352 = (Space(16))


            .RC361 = (Space(8))
            .RC362 = (Space(16))


            .RC371 = (Space(8))
            .RC372 = (Space(16))


            .RC381 = (Space(8))
            .RC382 = (Space(16))


            .RC391 = (Space(8))
            .RC392 = (Space(16))


            .RC401 = (Space(8))
            .RC402 = (Space(16))


            .RC411 = (Space(8))
            .RC412 = (Space(16))


            .RC421 = (Space(8))
            .RC422 = (Space(16))


            .RC431 = (Space(8))
            .RC432 = (Space(16))


            .RC441 = (Space(8))
            .RC442 = (Space(16))

            .RC451 = (Space(8))
            .RC452 = (Space(16))


            .RC461 = (Space(8))
            .RC462 = (Space(16))

            .RC471 = (Space(8))
            .RC472 = (Space(16))

            .RC481 = (Space(8))
            .RC482 = (Space(16))

            .RC491 = (Space(8))
            .RC492 = (Space(16))


            .RC501 = (Space(8))
            .RC502 = (Space(16))

            .RC511 = (Space(8))
            .RC512 = (Space(16))


            .RC521 = (Space(8))
            .RC522 = (Space(16))

            .RC531 = (Space(8))
            .RC532 = (Space(16))

            .RC541 = (Space(8))
            .RC542 = (Space(16))


            .RC551 = (Space(8))
            .RC552 = (Space(16))

            .RC561 = (Space(8))
            .RC562 = (Space(16))


            .RC571 = (Space(8))
            .RC572 = (Space(16))

            .RC581 = (Space(8))
            .RC582 = (Space(16))

            .RC591 = (Space(8))
            .RC592 = (Space(16))

            .RC601 = (Space(8))
            .RC602 = (Space(16))

            .RC611 = (Space(8))
            .RC612 = (Space(16))

            .RC621 = (Space(8))
            .RC622 = (Space(16))

            .RC631 = (Space(8))
            .RC632 = (Space(16))

            .RC641 = (Space(8))
            .RC642 = (Space(16))


            .RC651 = (Space(8))
            .RC652 = (Space(16))

            .RC661 = (Space(8))
            .RC662 = (Space(16))

            .RC671 = (Space(8))
            .RC672 = (Space(16))

            .RC681 = (Space(8))
            .RC682 = (Space(16))

            .RC691 = (Space(8))
            .RC692 = (Space(16))

            .RC701 = (Space(8))
            .RC702 = (Space(16))

            .RCFille = ("")
            ' The loop builds a filler of 116 spaces, the same result as Space(116).
            For i = 1 To 116
                .RCFille = .RCFille & " "
            Next

            ' RCCont is always "A", and RCLF closes the record with two CR LF pairs.
            .RCCont = ("A")

            .RCLF = vbCrLf & vbCrLf

            ' AggiungiElenco is called last, after every field has been filled, so the record it
            ' receives by name is complete. The running totals have already been updated by then.
            AggiungiElenco("RtCli")

        End With

    End Sub


#End Region

End Module
