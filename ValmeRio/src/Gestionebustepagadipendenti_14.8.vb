' Posts a payslip rounding difference as a single new ledger row. It reads the target account from
' row 17 of tabellacontiutili, then appends a record to rrcd4 filled from the form's dates, the
' seat and currency globals and the current transaction number. Positive amounts go to euro
' deposits, and negative ones, with the sign flipped, go to euro withdrawals. rrcd4 must already
' be open and updatable before the call, because the code calls AddNew on it directly.
Partial Friend Class Gestionebustepagadipendenti_14
	Inherits System.Windows.Forms.Form
	
    Private Sub Registra_arrotondamento(ByRef V_Arrotondamento As Decimal)
        If IsNt(V_Arrotondamento) Then Exit Sub


        Dim N_Conto As Double
        ' Opened with cursor type 3 and lock type 2 (ADO static, pessimistic), and closed on both
        ' branches so rrcd22 can be reopened later.
        rrcd22.Open("select * from tabellacontiutili where id = 17", cn, 3, 2)
        ' A missing row or a null account shows a critical warning and writes nothing.
        If Not rrcd22.EOF AndAlso Not IsDBNull(rrcd22.Fields("idconto").Value) Then
            N_Conto = CDbl(rrcd22.Fields("idconto").Value)
            rrcd22.Close()
        Else
            rrcd22.Close()
            MsgBox(S_WarnMancaArr, MsgBoxStyle.Critical) : Exit Sub
        End If
        If IsNt(N_Conto) Then
            MsgBox(S_WarnMancaArr, MsgBoxStyle.Critical)
            Exit Sub
        End If

        With rrcd4
            ' From here on, a runtime error shows its message and Resume Next continues with the
            ' following statement, so one failing field assignment still lets Update run.
            On Error GoTo CrtErr_Handler
            .AddNew()

            .Fields("idsedecompetenza").Value = C_SedeCompetenza
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("dataTransazione").Value = Me.Databusta.Text
            .Fields("Description").Value = "Arrotondamento " & DataReport.Text
            .Fields("Ref_Nr").Value = ""
            If Not IsDBNull(Me.NrPr.Text) Then
                .Fields("NrPr").Value = Me.NrPr.Text
            End If
            .Fields("idconto").Value = N_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("DataReport").Value = Me.DataReport.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            ' Example: 0.37 gives eurodepositi 0.37 and europrelievi 0, while -0.37 gives
            ' europrelievi 0.37. Zero takes the else branch and stores 0 in both.
            If V_Arrotondamento > 0 Then
                .Fields("eurodepositi").Value = V_Arrotondamento
                .Fields("europrelievi").Value = 0
            Else
                .Fields("europrelievi").Value = V_Arrotondamento * -1
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("IdValuta").Value = C_Valuta
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("numerotransazione").Value = N_transizione
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            .Fields("Badge").Value = F_UsaBadge(.Fields("idconto").Value)
            ' When the account uses badges, the boolean first written to Badge is replaced by the
            ' badge for C_Contatto.
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = F_Badge(C_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0


            ' For currency id 1001 the local-currency amounts copy the euro amounts; for any other
            ' currency they keep the 0 set earlier.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            .Update()

        End With
        ' Exit Sub stops normal flow from falling into the error handler.
        Exit Sub
CrtErr_Handler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
