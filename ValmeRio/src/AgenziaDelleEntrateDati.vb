Partial Module AgenziaDelleEntrateDati

    Public Sub CaricaTabelleAdE()

        CaricaTabellaVersamenti()
        CaricaTabellaRegioni()
        CaricaTabellaProvince()
        CaricaF24_Codici()
        CaricaF24ElideTipiVer()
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


        ' The extra e-invoicing tables load only on the first run, and the step is marked done
        ' once they are loaded.
        If Not ModUpdateDb.F_EseguitaSP("AltreTabelleFatturaEl") Then
            AltreTabelleFatturaEl()
            ModUpdateDb.F_EseguoSP("AltreTabelleFatturaEl")
        End If


    End Sub


End Module
