' Builds one supplier's record for a yearly VAT list in the shared buffer RtCliR, then passes it
' to AggiungiElenco as "RtCli". Identity data comes from the current row of rrcd1, which the
' caller must have positioned. ElencoFornitoriIvaAnno is queried twice for the contact through the
' shared recordset rcdB on connection cn: once for the given invoice year and once for all other
' years. Each amount is rounded to whole units, stored as text and added to module-level running
' totals. rcdB must be closed on entry, because it is opened here and closed again after each
' query.
Imports ADODB
Partial Module ElenchiIva

    ''' <summary>
    ''' Progressivo becomes the record's sequence field as text. Anno and C_Contatto are
    ''' concatenated directly into the SQL text, and none of the three is changed here.
    ''' </summary>
    Public Sub CaricaFornitore(ByRef Progressivo As Double, ByRef Anno As Integer, ByRef C_Contatto As Double)
        With RtCliR
            .RC0 = CStr(1)
            .RC11 = "FR001001"
            .RC12 = CStr(Progressivo)
            .RC21 = "FR002001"
            ' A null tax code becomes an empty string.
            If Not IsDBNull(rrcd1.Fields("Codicefiscale").Value) Then .RC22 = rrcd1.Fields("Codicefiscale").Value Else .RC22 = ""
            .RC31 = "FR003001" : .RC32 = rrcd1.Fields("PartitaIva").Value
            Ssql = "select * FROM ElencoFornitoriIvaAnno where annofattura = " & Anno
            Ssql = Ssql + " and idcontatto = " & C_Contatto
            rcdB.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Only the first returned row is read; any further rows for the same year and contact
            ' are ignored.
            If Not rcdB.EOF Then
                .RC41 = "FR004001" : .RC51 = "FR004002"
                .RC61 = "FR005001"
                .RC71 = "FR006001"
                .RC81 = "FR007001"
                .RC91 = "FR008001"
                If Not IsDBNull(rcdB.Fields("TotaliImponibili").Value) Then
                    ' Math.Round to 0 digits rounds halves to even, so 2.5 gives 2 and 3.5 gives
                    ' 4. The same rounded value goes to both the field and TotImp, so the running
                    ' total equals the sum of the written amounts.
                    .RC42 = CStr(Math.Round(rcdB.Fields("TotaliImponibili").Value, 0))
                    TotImp = TotImp + Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)
                Else
                    .RC42 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaleIva").Value) Then
                    .RC52 = CStr(Math.Round(rcdB.Fields("TotaleIva").Value, 0))
                    TotIva = TotIva + Math.Round(rcdB.Fields("TotaleIva").Value, 0)
                Else
                    .RC52 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaliNonImponibili").Value) Then
                    .RC72 = CStr(Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0))
                    TotNimp = TotNimp + Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)
                Else
                    .RC72 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaliEsenti").Value) Then
                    .RC82 = CStr(Math.Round(rcdB.Fields("TotaliEsenti").Value, 0))
                    TotEs = TotEs + Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)
                Else
                    .RC82 = CStr(0)
                End If
                ' These two amounts have no source column and are always zero.
                .RC62 = CStr(0) : .RC92 = CStr(0)
            Else
                .RC41 = "FR004001" : .RC51 = "FR004002"
                .RC61 = "FR005001"
                .RC71 = "FR006001"
                .RC81 = "FR007001"
                .RC91 = "FR008001"
                .RC42 = CStr(0) : .RC52 = CStr(0) : .RC62 = CStr(0) : .RC72 = CStr(0)
                .RC82 = CStr(0) : .RC92 = CStr(0)
            End If
            rcdB.Close()
            ' "not annofattura = Anno" picks every other year. Rows whose annofattura is null are
            ' excluded, since a comparison with null is not true.
            Ssql = "select * FROM ElencoFornitoriIvaAnno where not annofattura = " & Anno
            Ssql = Ssql + " and idcontatto = " & C_Contatto
            rcdB.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rcdB.EOF Then
                .RC111 = "FR009001"
                .RC121 = "FR010001"
                .RC131 = "FR011001"
                .RC141 = "FR012001"
                .RC151 = "FR013001"
                If Not IsDBNull(rcdB.Fields("TotaliImponibili").Value) Then
                    .RC102 = CStr(Math.Round(rcdB.Fields("TotaliImponibili").Value, 0))
                    ' Totals for other years accumulate separately in the *Ap variables.
                    TotImpAp = TotImpAp + Math.Round(rcdB.Fields("TotaliImponibili").Value, 0)
                Else
                    .RC102 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaleIva").Value) Then
                    .RC112 = CStr(Math.Round(rcdB.Fields("TotaleIva").Value, 0))
                    TotIvaAp = TotIvaAp + Math.Round(rcdB.Fields("TotaleIva").Value, 0)
                Else
                    .RC112 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaliNonImponibili").Value) Then
                    .RC132 = CStr(Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0))
                    TotNimpAp = TotNimpAp + Math.Round(rcdB.Fields("TotaliNonImponibili").Value, 0)
                Else
                    .RC132 = CStr(0)
                End If
                If Not IsDBNull(rcdB.Fields("TotaliEsenti").Value) Then
                    .RC142 = CStr(Math.Round(rcdB.Fields("TotaliEsenti").Value, 0))
                    TotEsAp = TotEsAp + Math.Round(rcdB.Fields("TotaliEsenti").Value, 0)
                Else
                    .RC142 = CStr(0)
                End If
                .RC122 = CStr(0) : .RC152 = CStr(0)
            Else
                .RC111 = "FR009001"
                .RC121 = "FR010001"
                .RC131 = "FR011001"
                .RC141 = "FR012001"
                .RC151 = "FR013001"
                .RC102 = CStr(0) : .RC112 = CStr(0) : .RC122 = CStr(0) : .RC132 = CStr(0)
                .RC142 = CStr(0) : .RC152 = CStr(0)
            End If
            rcdB.Close()
            ' Spaces are removed, then RSet pads on the left to the field's current length. If the
            ' field is held at width 10, "1234" becomes six spaces followed by "1234".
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
            ' The closing marker and two line breaks end the record. AggiungiElenco is called only
            ' after every field is set.
            .RCCont = "A" : .RCLF = vbCrLf & vbCrLf
            AggiungiElenco("RtCli")
        End With
    End Sub

End Module
