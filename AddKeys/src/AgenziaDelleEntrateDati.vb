' Calls fourteen loader routines one after another, in a fixed order, through a single public
' entry point.
Partial Module AgenziaDelleEntrateDati

    Public Sub CaricaTabelleAdE()

        ' Each call finishes before the next starts, so an exception in one skips every later
        ' call.
        CaricaTabellaVersamenti()
        CaricaTabellaRegioni()
        CaricaTabellaProvince()
        CaricaF24_Codici()
        CaricaEntiRiscossione()
        CaricaCodiciSediRiscossione()
        CaricaAltriEntiPreviEdAss()
        CaricaT1Territorio()
        CaricaFE_Stati()
        CaricaFE_RegimeFiscale()
        CaricaFE_TipoDoc()
        CaricaFE_Traiva()
        CaricaFE_NaturaGiuridica()
        CaricaFE_CodiciDiCarica()

    End Sub

End Module
