' Builds the header and trailer records of an "ECF" list export. CaricaRTO fills RTOR from the
' first company row, and CaricaRCoda copies most of its fields into RCodaR, so CaricaRTO must run
' first; each then passes its record key to AggiungiElenco.
Partial Module ElenchiIva
    Public Sub CaricaRTO(ByRef Anno As Integer)
        Ssql = "select * FROM datiazienda"
        ' Only the first row of datiazienda is read.
        rcdB.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        With RTOR
            .R1 = "0"
            .R2 = "ECF"
            .R3 = "00"
            .R4 = FormatIntZero(38, 2, "0")
            .R5 = rcdB("Codicefiscale").Value
            .R6 = rcdB("PartitaIva").Value
            ' Mid keeps at most 70 characters, and shorter names pass through unchanged.
            .R13 = Mid(rcdB("nome").Value, 1, 70)
            .R14 = Mid(rcdB("città").Value, 1, 40)
            .R15 = Mid(rcdB("Provincia").Value, 1, 2)
            .R17 = FormatIntZero(Anno, 4, "0")
            .R18 = FormatIntZero(1, 4, "0")
            .R19 = FormatIntZero(1, 4, "0")
            .R25 = "A"
            .R26 = vbCrLf
        End With
        Finally
            ' The recordset is closed even if a field read throws, and then AggiungiElenco is not
            ' reached.
            rcdB.Close()
        End Try
        Dim k As String = "RTO"
        Call AggiungiElenco(k)
    End Sub
    Public Sub CaricaRCoda(ByRef Anno As Integer)
        With RCodaR
            .R1 = "9"
            .R2 = "ECF"
            .R3 = "00"
            .R4 = "38"
            ' R7 to R12, R16 and R20 to R23 are not set by CaricaRTO, so they carry whatever RTOR
            ' already held.
            .R5 = RTOR.R5
            .R6 = RTOR.R6
            .R7 = RTOR.R7
            .R8 = RTOR.R8
            .R9 = RTOR.R9
            .R10 = RTOR.R10
            .R11 = RTOR.R11
            .R12 = RTOR.R12
            .R13 = RTOR.R13
            .R14 = RTOR.R14
            .R15 = RTOR.R15
            .R16 = RTOR.R16
            .R17 = CStr(4)
            ' The year is written with CStr, while the header uses FormatIntZero with width 4.
            .R18 = CStr(Anno)
            .R19 = RTOR.R19
            .R20 = RTOR.R20
            .R21 = RTOR.R21
            .R22 = RTOR.R22
            .R23 = RTOR.R23

            .R24 = CStr(1490) 'non so se corretto , dice solo numerico fissato a 0 (meglio 1490)
            .R25 = "A"
            .R26 = vbCrLf
        End With
        Dim K As String = "RCoda"
        Call AggiungiElenco(K)
    End Sub
End Module
