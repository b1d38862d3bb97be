' Posts a balancing pair of ledger rows for one grid row's difference. One row goes on the row's
' own account and one on C_DifferenzeCambio, with the amount on opposite sides. Both rows share
' one transaction number and are written inside a single connection transaction, so either both
' are stored or neither is.
Partial Module ChiusurPerFineEsModuliReg
    ''' <summary>
    ''' C_rig selects the DataGrid1 row whose account, contact, project and site columns are copied.
    ''' The sign of Differenza decides which side each posted row takes.
    ''' </summary>
    Public Sub Aggiorna_LggDC(DataGrid1 As Object, C_rig As Integer, Differenza As Decimal)
        If IsNt(Differenza) = True Then Exit Sub

        sql = "select * from PartitaDoppia where idtransazione =0"
        ' ADO cursor type 1 (keyset) and lock type 2 (pessimistic) let AddNew and Update write
        ' through this recordset.
        rrcd4.Open(sql, cn, 1, 2)
        Dim ProgressivoTrans As Double
        cn.BeginTrans()
        Try
        ' ProgressivoTrans is filled by reference. N_regI keeps the first number issued in the
        ' run, while N_RegF moves to each new one.
        AggiornaProgressivoPrimaNotaserie(ProgressivoTrans)
        If IsNt(N_regI) Then N_regI = ProgressivoTrans
        N_RegF = ProgressivoTrans

        rrcd4.AddNew()
        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(C_rig).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idContatto").Value = DataGrid1.Rows(C_rig).Cells("idContatto").Value
        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value

        Dim valre As Double = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        ' Project ids above 10000001 take their competence site from Sede_progetto. For example,
        ' 10000002 is looked up, while 10000001 or lower keeps the grid's idsedecompetenza.
        If (valre) > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(valre)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(C_rig).Cells("idsedecompetenza").Value
        End If

        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(C_rig).Cells("idsedeamm").Value
        rrcd4.Fields("idconto").Value = DataGrid1.Rows(C_rig).Cells("idconto").Value

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        ' For accounts where F_UsaBadge is true, the row carries the grid's Badge and its contact
        ' is reset to 0.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = DataGrid1.Rows(C_rig).Cells("Badge").Value
            rrcd4.Fields("idcontatto").Value = 0
        End If


        rrcd4.Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgressivoTrans
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("Description").Value = ChiusurPerFineEs.Descrizione.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' A Differenza of 12.40 goes to eurodepositi. A Differenza of -12.40 is stored as 12.40 in
        ' europrelievi. The importo fields stay 0.
        If Differenza > 0 Then
            rrcd4.Fields("eurodepositi").Value = Differenza
            rrcd4.Fields("europrelievi").Value = 0
        Else
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = Differenza * -1
        End If
        rrcd4.Update()
        ' This second row reuses the date, description and transaction number, but posts against
        ' the exchange-difference account.
        rrcd4.AddNew()

        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(C_rig).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgressivoTrans
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("Description").Value = ChiusurPerFineEs.Descrizione.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = C_DifferenzeCambio

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value


        valre = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        If (valre) > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(valre)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(C_rig).Cells("idsedecompetenza").Value
        End If

        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(C_rig).Cells("idsedeamm").Value
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' The sides mirror the first row. With Differenza = -12.40, the first row withdraws 12.40
        ' and this row deposits 12.40.
        If Differenza > 0 Then
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = Differenza
        Else
            rrcd4.Fields("eurodepositi").Value = Differenza * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = DataGrid1.Rows(C_rig).Cells("Badge").Value
            rrcd4.Fields("idcontatto").Value = 0
        End If

        rrcd4.Update()
            cn.CommitTrans()
        Catch
            ' Any pending AddNew is cancelled before the rollback, so Finally can close the
            ' recordset. The error is then rethrown to the caller.
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            cn.RollbackTrans()
            Throw
        Finally
            rrcd4.Close()
        End Try
        ' This call is reached only after a successful commit, because a rethrown error leaves the
        ' method first.
        P_AggiornaLoco(ProgressivoTrans, Id_SedeGlobale)

    End Sub

End Module
