' Posts the row in rrcd0 as a pair of mirrored entries into rrcd4 under one transaction number,
' iii. The first entry is on the transit account C_contoTransitorio and the second on the row's
' own account, rrcd0!idconto. The form decides the side of each entry: a filled AvereOrigine puts
' the amount on the transit entry's withdrawals and the account entry's deposits, and otherwise a
' filled DareOrigine does the reverse. Currencies other than 1001 are converted to euro with
' F_CambioInforEuro, using the form's report date and currency. Negative amounts are moved to the
' opposite side before each save.
Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    Private Sub MemorizzaSede()

        ' Nothing is posted when rrcd0!eurodepositi fails the IsNt check, because the amount logic
        ' below copies this field into both entries.
        If IsNt(rrcd0!eurodepositi) = True Then Exit Sub
        ' Runs before either AddNew, so both entries written below carry the same iii as
        ' numerotransazione.
        Call AggiornaProgressivoPrimaNotaserie(iii)

        rrcd4.AddNew()
        rrcd4!dataTransazione = rrcd0!dataTransazione
        rrcd4!Description = rrcd0!Description
        rrcd4!idContatto = 0
        rrcd4!idsedecompetenza = rrcd0!idsedecompetenza


        'carico importi loro
        If IsNt(AvereOrigine.Text) = False Then
            ' Currency 1001 puts the amount straight into the euro columns; the importo columns
            ' are filled from them just before the save.
            If rrcd0!IdValuta = 1001 Then
                rrcd4!importodepositi = 0
                rrcd4!importoprelievi = 0

                rrcd4!eurodepositi = 0
                rrcd4!europrelievi = rrcd0!eurodepositi

            Else
                ' For any other currency the amount goes into the importo columns, and both euro
                ' figures are converted with the form's report date and currency, including the
                ' zero side.
                rrcd4!importodepositi = 0
                rrcd4!importoprelievi = rrcd0!eurodepositi

                rrcd4!europrelievi = F_CambioInforEuro((rrcd4!importoprelievi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                rrcd4!eurodepositi = F_CambioInforEuro((rrcd4!importodepositi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
            End If
        Else
            ' Reached only when AvereOrigine is empty; if DareOrigine is also empty, no amount is
            ' assigned to this entry.
            If IsNt(DareOrigine.Text) = False Then
                If rrcd0!IdValuta = 1001 Then
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = 0

                    rrcd4!eurodepositi = rrcd0!eurodepositi
                    rrcd4!europrelievi = 0
                Else
                    rrcd4!importodepositi = rrcd0!eurodepositi
                    rrcd4!importoprelievi = 0

                    rrcd4!europrelievi = F_CambioInforEuro((rrcd4!importoprelievi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                    rrcd4!eurodepositi = F_CambioInforEuro((rrcd4!importodepositi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                End If

            End If
        End If


        ' A negative amount moves to the other side as a positive value. For example, europrelievi
        ' -50 becomes eurodepositi 50 with europrelievi 0, so the next check no longer fires.
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If

        rrcd4!idsedeamm = C_sedeAmmOrigine

        ' The first entry books against the transit account, and its group and project are looked
        ' up from that account.
        rrcd4!idconto = C_contoTransitorio
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)


        rrcd4!IdValuta = rrcd0!IdValuta
        rrcd4!DataReport = rrcd0!DataReport

        rrcd4!idsede = Id_SedeGlobale
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)

        rrcd4!numerotransazione = iii
        rrcd4!Ref_Nr = Nrmov.Text
        rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = 0


        ' On Error Resume Next stays in force for the assignments up to the save, so failures in
        ' those assignments are silently skipped.
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' For currency 1001 the importo columns copy the euro columns after the sign checks above.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi

        End If

        ' Multiplying by zero leaves DValuta and AValuta at zero for numeric amounts.
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0


        ' Error trapping is restored before Update, so a failing save of the first entry raises an
        ' error instead of being skipped.
        On Error GoTo 0
        rrcd4.Update()


        'nuova scrittura
        rrcd4.AddNew()
        rrcd4!idsedeamm = C_sedeAmmOrigine
        rrcd4!dataTransazione = rrcd0!dataTransazione
        rrcd4!Description = rrcd0!Description
        rrcd4!idContatto = 0
        rrcd4!idsedecompetenza = rrcd0!idsedecompetenza

        'carico importi loro
        If IsNt(AvereOrigine.Text) = False Then
            ' The sides are swapped relative to the first entry: Avere now fills deposits and Dare
            ' fills withdrawals, so the pair offsets across the two accounts.
            If rrcd0!IdValuta = 1001 Then
                rrcd4!importodepositi = 0
                rrcd4!importoprelievi = 0

                rrcd4!eurodepositi = rrcd0!eurodepositi
                rrcd4!europrelievi = 0

            Else
                rrcd4!importodepositi = rrcd0!eurodepositi
                rrcd4!importoprelievi = 0

                rrcd4!europrelievi = F_CambioInforEuro((rrcd4!importoprelievi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                rrcd4!eurodepositi = F_CambioInforEuro((rrcd4!importodepositi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
            End If
        Else
            If IsNt(DareOrigine.Text) = False Then
                If rrcd0!IdValuta = 1001 Then
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = 0

                    rrcd4!eurodepositi = 0
                    rrcd4!europrelievi = rrcd0!eurodepositi
                Else
                    rrcd4!importodepositi = 0
                    rrcd4!importoprelievi = rrcd0!eurodepositi

                    rrcd4!europrelievi = F_CambioInforEuro((rrcd4!importoprelievi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                    rrcd4!eurodepositi = F_CambioInforEuro((rrcd4!importodepositi), CDate(DatareportOrigine.Text), ValutaOrigine.Text)
                End If

            End If
        End If


        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If

        ' The second entry uses the original row's account and, unlike the first, also sets
        ' idprogettoadmin to C_Donor.
        rrcd4!idconto = rrcd0!idconto
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)


        rrcd4!IdValuta = rrcd0!IdValuta
        rrcd4!DataReport = rrcd0!DataReport

        rrcd4!idsede = Id_SedeGlobale
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!idsedecompetenza = rrcd0!idsedecompetenza

        rrcd4!numerotransazione = iii
        rrcd4!Ref_Nr = Nrmov.Text
        rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
        rrcd4!idprogettoadmin = C_Donor


        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = 0


        ' Resume Next is not turned off before the Update below, so a failure while saving the
        ' second entry is skipped silently.
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If


        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4.Update()

    End Sub

End Class
