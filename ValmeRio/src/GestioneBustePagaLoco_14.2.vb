' Handles the local-charges part of a pay-slip form. It converts an amount with a dated exchange
' rate, sets up to five charge input pairs from a table keyed by the seat's country, and posts the
' gross tax amount and the charge total as new rows in an entry table named after the computer.
' ControlliPersonalizzati must run before SalvaRigaOneri, because it sets the shared Controlli
' count and the C_Personalizza flag that the save step reads to decide which charge boxes to sum.
' Database work goes through the shared connection cn and the shared recordsets rrcd30 and rrcd1,
' with SQL built by string concatenation.
Imports ADODB

Partial Friend Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents Command39 As System.Windows.Forms.Button
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
#End Region


    ''' <summary>
    ''' Converts importo using the rate that covers the report date for the selected currency,
    ''' rounded to two decimals. It returns 0 when the slip date is not a valid date, the currency
    ''' or amount is empty as IsNt judges it, or no rate row matches.
    ''' </summary>
    Private Function CambioInv(ByRef importo As Decimal) As Decimal

        Dim Tasso As Decimal

        CambioInv = 0

        If Not IsDate(Me.Databusta.Text) Or IsNt(Me.Databusta) Then
            Exit Function
        End If

        If IsNt(Me.DcValuta.Text) Then
            Exit Function
        End If

        If IsNt(importo) Then
            Exit Function
        End If

        ' The rate table is chosen at run time: CambiUIC when F_UsaUic is True, otherwise
        ' CambiInfoEuro. Both tables are queried with the same columns.
        sql = "select * from   "


        If F_UsaUic() = True Then

            sql = sql & vbCrLf & " CambiUIC  "
        Else

            sql = sql & vbCrLf & " CambiInfoEuro  "

        End If

        sql = sql & vbCrLf & " where ("

        ' Both bounds are inclusive, written as "less than or equal" and "greater than or equal".
        ' A rate period whose inizio or fine falls on the report date therefore still matches.
        sql = sql & vbCrLf & " (inizio <" & StringaData(CDate(Me.DataReport.Text))
        sql = sql & vbCrLf & " or inizio = " & StringaData(CDate(Me.DataReport.Text)) & ")"

        sql = sql & vbCrLf & " and  "

        sql = sql & vbCrLf & " (fine >" & StringaData(CDate(Me.DataReport.Text))
        sql = sql & vbCrLf & " or fine = " & StringaData(CDate(Me.DataReport.Text)) & ")"


        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " ("
        ' Single quotes in the currency text are doubled so the literal stays well formed. The
        ' value is used with LIKE, so any wildcard characters in it act as patterns.
        sql = sql & vbCrLf & " isoValuta like  '" & Replace(Me.DcValuta.Text, "'", "''")
        sql = sql & "' )"

        ' Newest start date first, so the row read below is the rate period that began most
        ' recently, if periods overlap.
        sql = sql & vbCrLf & " ORDER BY Inizio desc"


        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' From here on, run-time errors are skipped. If reading or converting Tasso fails, Tasso
        ' stays at its default of 0, and the result is 0 in either branch.
        On Error Resume Next

        If rrcd30.EOF = True Or rrcd30.BOF = True Then
            CambioInv = 0
        Else

            If Not IsNt(rrcd30.Fields("Tasso").Value) Then

                Tasso = CDec(rrcd30.Fields("Tasso").Value)

            End If

            If IsNt(Tasso) Then
                CambioInv = 0
            Else
                ' Example: importo 100 and Tasso 1.23456 give 123.456, stored as 123.46. Decimal
                ' Math.Round rounds midpoints to even by default, so 0.125 becomes 0.12.
                CambioInv = Math.Round(importo * Tasso, 2)
            End If
        End If


        rrcd30.Close()

    End Function

    ''' <summary>
    ''' Resets the five charge slots to a disabled default, then enables one slot per local-charge
    ''' row configured for the state of the competent seat. Controlli ends as the number of slots
    ''' filled, from 0 to 5.
    ''' </summary>
    Private Sub ControlliPersonalizzati()
        Dim rriepilo As ADODB.Recordset
        Dim sql As String


        ' Once a customised layout has been applied, later calls leave the form as it is until
        ' something else sets C_Personalizza back to False.
        If C_Personalizza = True Then
            Exit Sub
        End If

        ' Form Standard

        Controlli = 0
        C_Personalizza = False

        ' Defaults are written with a comma decimal separator. The save step converts this text to
        ' numbers, so the conversion depends on the current culture reading "0,00" as zero.
        Oneri0.Text = "0,00"
        OneriOng0.Text = "0,00"

        Oneri1.Text = "0,00"
        OneriOng1.Text = "0,00"

        Oneri2.Text = "0,00"
        OneriOng2.Text = "0,00"

        Oneri3.Text = "0,00"
        OneriOng3.Text = "0,00"

        Oneri4.Text = "0,00"
        OneriOng4.Text = "0,00"

        IrpefLorda.Text = "0,00"

        OneriOng0.Enabled = False
        OneriOng1.Enabled = False
        OneriOng2.Enabled = False
        OneriOng3.Enabled = False
        OneriOng4.Enabled = False

        Oneri0.Enabled = False
        Oneri1.Enabled = False
        Oneri2.Enabled = False
        Oneri3.Enabled = False
        Oneri4.Enabled = False

        LabelOneri0.Text = "Not Available"
        LabelOneri1.Text = "Not Available"
        LabelOneri2.Text = "Not Available"
        LabelOneri3.Text = "Not Available"
        LabelOneri4.Text = "Not Available"

        Label10.Visible = True
        Label14.Visible = True
        Label7.Visible = True
        Label24.Visible = True

        IrpefLorda.Visible = True
        IrpefLorda.ReadOnly = False
        C_Personalizza = False

        ' Without a competent seat, the form stays in its standard layout: IrpefLorda editable and
        ' every charge slot disabled.
        If IsNt(C_SedeCompetenza) Then Exit Sub


        sql = "select * from BustePagaLocoLocalCharges"
        ' The seat's IdStato is looked up in elencosedi. The ORDER BY fixes which charge row lands
        ' in which slot.
        sql = sql & " where  idstato = " & CaricaValore("elencosedi", "IdStato", "idsede", C_SedeCompetenza)
        sql = sql & "  order by Comodoautonumbersede, IdAutonumber"

        rriepilo = New ADODB.Recordset


        With rriepilo

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not .EOF

                ' The first matching row switches the form from entering IrpefLorda directly to
                ' entering charges in slots. If there are no rows, IrpefLorda stays enabled and
                ' C_Personalizza stays False.
                IrpefLorda.Enabled = False
                IrpefLorda.Text = "0,00"

                C_Personalizza = True

                ' ArrOneri keeps the account id at the same index as the slot number, so slot n
                ' and ArrOneri(n) describe the same charge.
                ArrOneri(Controlli) = CInt(.Fields("idconto").Value)

                Select Case Controlli
                    Case 0

                        Oneri0.Enabled = True
                        OneriOng0.Enabled = True
                        LabelOneri0.Text = .Fields("descrizione").Value

                    Case 1
                        Oneri1.Enabled = True
                        OneriOng1.Enabled = True
                        LabelOneri1.Text = .Fields("descrizione").Value

                    Case 2
                        Oneri2.Enabled = True
                        OneriOng2.Enabled = True
                        LabelOneri2.Text = .Fields("descrizione").Value

                    Case 3
                        Oneri3.Enabled = True
                        OneriOng3.Enabled = True
                        LabelOneri3.Text = .Fields("descrizione").Value

                    Case 4
                        Oneri4.Enabled = True
                        OneriOng4.Enabled = True
                        LabelOneri4.Text = .Fields("descrizione").Value
                End Select

                Controlli += 1

                ' Only five slots exist, so any sixth or later row is ignored. The loop exits
                ' before MoveNext.
                If Controlli = 5 Then Exit Do
                .MoveNext()

            Loop

            .Close()

        End With ' rriepilo

    End Sub

    ''' <summary>
    ''' Appends up to two rows to the per-computer InserimentoProgetto table for the current
    ''' transaction, both with counterpart account C_Irpef. One row holds the IrpefLorda amount; the
    ''' other holds the sum of the enabled charge slots when the customised layout is active.
    ''' </summary>
    Private Sub SalvaRigaOneri()
        Dim Tot_Oneri As Decimal

        Dim rrAppoggio As ADODB.Recordset
        Dim rriepilo As ADODB.Recordset


        If Not IsNt(IrpefLorda.Text) Then

            NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
            ' The WHERE clause only narrows the keyset. No existing row is read; the recordset is
            ' opened with optimistic locking so AddNew can append a row.
            sql = "select * from " & NomeTabella & " where numerotransazione  = " & CDbl(Me.NumeroTransazione.Text) & " and idsede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " and idcontocp = " & C_Irpef

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            rrAppoggio = rrcd1

            With rrAppoggio

                .AddNew()

                .Fields("numerotransazione").Value = Me.NumeroTransazione.Text
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("NumeroTransazioneTemp").Value = ""

                .Fields("dataTransazione").Value = Me.Databusta.Text
                .Fields("dataFattura").Value = Me.Databusta.Text
                .Fields("DataReport").Value = Me.DataReport.Text


                .Fields("idContatto").Value = C_Contatto
                ' This overwrites the shared C_Conto with the account found for C_Contatto.
                C_Conto = IdContoRiLeggi(.Fields("idContatto").Value)

                .Fields("idconto").Value = C_Conto

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("IdValuta").Value = C_Valuta

                ' When C_Valuta is above 1001, the amount goes into the importo fields and the
                ' euro fields receive the value converted by CambiUtilizza.Cambio. Otherwise only
                ' the euro fields carry the amount.
                If C_Valuta > 1001 Then

                    ' The text is compared and added as a number through implicit conversion. A
                    ' positive amount is a deposit. Zero or a negative amount is a withdrawal
                    ' stored as its magnitude: -50 gives importoprelievi 50 and europrelievi equal
                    ' to the converted 50.
                    If Me.IrpefLorda.Text > 0 Then

                        .Fields("importodepositi").Value = Me.IrpefLorda.Text


                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(Me.DcValuta.Text, Me.IrpefLorda.Text + 0, Me.DataReport.Text)


                        .Fields("importoprelievi").Value = 0

                        .Fields("europrelievi").Value = 0

                    Else

                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = 0

                        .Fields("europrelievi").Value = -CambiUtilizza.Cambio(Me.DcValuta.Text, Me.IrpefLorda.Text + 0, Me.DataReport.Text)
                        .Fields("importoprelievi").Value = -(Me.IrpefLorda.Text + 0)

                    End If

                Else

                    If Me.IrpefLorda.Text > 0 Then

                        .Fields("eurodepositi").Value = Me.IrpefLorda.Text

                        .Fields("europrelievi").Value = 0

                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0

                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0

                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = -(Me.IrpefLorda.Text + 0)
                    End If

                End If

                ' Description keeps at most the first 60 characters of CampoDes.
                If Len(Me.CampoDes.Text) < 61 Then
                    .Fields("Description").Value = Me.CampoDes.Text
                Else
                    .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
                End If

                .Fields("Ref_Nr").Value = Ref_Nr.Text


                .Fields("idprogetto").Value = Cd_Progetto
                .Fields("Spunta").Value = 0

                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 0

                .Fields("IdProgettoAdmin").Value = 0

                .Fields("idprogettorendiconto").Value = Cd_Progetto

                .Fields("IDContoCp").Value = C_Irpef
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("IDContattoCp").Value = C_Contatto

                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                .Fields("IdSedeAmm").Value = C_SedeAmm


                .Update()

                .Close()

            End With

        End If


        ' Charge totals are posted only when ControlliPersonalizzati enabled at least one slot.
        ' The Controlli value it left behind limits how many slot pairs are added.
        If C_Personalizza = True Then

            Tot_Oneri = 0


            ' Example: with Controlli = 2, Oneri0 "10,00", OneriOng0 "5,00", Oneri1 "2,50" and
            ' OneriOng1 "0,00", the total is 17.50. Slots 2 to 4 are not read.
            For i = 0 To Controlli - 1

                Select Case i
                    Case 0


                        Tot_Oneri = Tot_Oneri + (Oneri0.Text + 0) + (OneriOng0.Text + 0)


                    Case 1
                        Tot_Oneri = Tot_Oneri + (Oneri1.Text + 0) + (OneriOng1.Text + 0)

                    Case 2
                        Tot_Oneri = Tot_Oneri + (Oneri2.Text + 0) + (OneriOng2.Text + 0)

                    Case 3
                        Tot_Oneri = Tot_Oneri + (Oneri3.Text + 0) + (OneriOng3.Text + 0)

                    Case 4
                        Tot_Oneri = Tot_Oneri + (Oneri4.Text + 0) + (OneriOng4.Text + 0)

                End Select

            Next i


            If Not IsNt(Tot_Oneri) Then


                NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
                sql = "select * from " & NomeTabella & " where numerotransazione  = " & CDbl(Me.NumeroTransazione.Text) & " and idsede = " & Id_SedeGlobale
                sql = sql & vbCrLf & " and idcontocp = " & C_Irpef

                ' The same table and C_Irpef counterpart are used as for the IrpefLorda row, so
                ' one transaction can get two rows that differ only in their amounts.
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

                rriepilo = rrcd1

                With rriepilo

                    .AddNew()

                    .Fields("numerotransazione").Value = Me.NumeroTransazione.Text
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("IdSedeAmm").Value = C_SedeAmm

                    .Fields("NumeroTransazioneTemp").Value = ""

                    .Fields("dataTransazione").Value = Me.Databusta.Text
                    .Fields("dataFattura").Value = Me.Databusta.Text
                    .Fields("DataReport").Value = Me.DataReport.Text

                    .Fields("idContatto").Value = C_Contatto
                    C_Conto = IdContoRiLeggi(.Fields("idContatto").Value)

                    .Fields("idconto").Value = C_Conto
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("IdValuta").Value = C_Valuta

                    If C_Valuta > 1001 Then

                        ' Same sign rule as the IrpefLorda row: a positive total is a deposit, and
                        ' zero or a negative total becomes a withdrawal of its magnitude.
                        If Tot_Oneri > 0 Then

                            .Fields("importodepositi").Value = Tot_Oneri


                            .Fields("eurodepositi").Value = CambiUtilizza.Cambio(Me.DcValuta.Text, Tot_Oneri, Me.DataReport.Text)


                            .Fields("importoprelievi").Value = 0

                            .Fields("europrelievi").Value = 0

                        Else

                            .Fields("eurodepositi").Value = 0
                            .Fields("importodepositi").Value = 0

                            .Fields("europrelievi").Value = -CambiUtilizza.Cambio(Me.DcValuta.Text, Tot_Oneri, Me.DataReport.Text)
                            .Fields("importoprelievi").Value = -(Tot_Oneri + 0)

                        End If

                    Else

                        If Tot_Oneri > 0 Then

                            .Fields("eurodepositi").Value = Tot_Oneri

                            .Fields("europrelievi").Value = 0

                            .Fields("importoprelievi").Value = 0
                            .Fields("importodepositi").Value = 0

                        Else
                            .Fields("importodepositi").Value = 0
                            .Fields("importoprelievi").Value = 0

                            .Fields("eurodepositi").Value = 0

                            .Fields("europrelievi").Value = -(Tot_Oneri + 0)
                        End If

                    End If

                    If Len(Me.CampoDes.Text) < 61 Then
                        .Fields("Description").Value = Me.CampoDes.Text
                    Else
                        .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text


                    .Fields("idprogetto").Value = Cd_Progetto


                    .Fields("Spunta").Value = 0

                    .Fields("Correzione").Value = 0
                    .Fields("Definito").Value = 0

                    .Fields("IdProgettoAdmin").Value = 0

                    .Fields("idprogettorendiconto").Value = Cd_Progetto

                    .Fields("IDContoCp").Value = C_Irpef
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("IDContattoCp").Value = C_Contatto

                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("IdSedeAmm").Value = C_SedeAmm


                    .Update()

                    .Close()

                End With ' riepilo

            End If


        End If


    End Sub
End Class
