' Posts a year-end closing entry as a pair of balancing rows in the partitadoppia table, inside
' one ADO transaction on the shared connection cn. The first row goes to one of two
' exchange-difference accounts and the second to the caller's account C_Conto, with the same Euro
' amount on opposite sides. Both rows share the transaction number iii from
' AggiornaProgressivoPrimaNota, and P_AggiornaLoco runs only after the commit. On any error, the
' unsaved row and the transaction are discarded and the error is raised again to the caller.
Partial Module ChiusurPerFineEsModuliReg
    Public Sub DGAChiudiSaldiDcIntroiti(ByRef C_Progetto1 As Double, ByRef C_Comp1 As Double, ByRef C_Valuta1 As Double, ByRef Euro1 As Decimal, ByRef C_Conto As Double, ByRef C_Contatto As Double, ByRef Badge As String)

        ' Returns before any database work when IsNt flags the amount, account, project or
        ' currency.
        If IsNothing.IsNt(Euro1) Then Exit Sub
        If IsNothing.IsNt(C_Conto) Then Exit Sub
        If IsNothing.IsNt(C_Progetto1) Then Exit Sub
        If IsNothing.IsNt(C_Valuta1) Then Exit Sub
        Dim TransAperta As Boolean = False
        Dim ErrNum As Integer
        Dim ErrDesc As String = ""
        On Error GoTo dfgh

        ' AggiornaProgressivoPrimaNota is called with iii, and both rows then use iii as their
        ' transaction number.
        Call AggiornaProgressivoPrimaNota(iii)
        Sede_Passaggio = Identificasede.Id_SedeGlobale
        ' N_TransRR1 is set only while IsNt still flags it, so it keeps the first number from a
        ' run of calls. N_TransRR2 is overwritten on every call.
        If IsNothing.IsNt(N_TransRR1) Then N_TransRR1 = iii
        N_TransRR2 = iii
        ' The recordset is opened only so that AddNew can be used on it.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' Both rows are committed together, so a failure on the second row also discards the
        ' first.
        cn.BeginTrans()
        TransAperta = True
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        With rrcd4


            .AddNew()

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale

            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text

            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

            .Fields("Description").Value = ChiusurPerFineEs.DGADescrizione1.Text

            .Fields("Ref_Nr").Value = ""

            .Fields("idContatto").Value = 0

            Dim CK_Id1 As Double
            ' The sign of Euro1 picks the account. For example, 50 goes to Id_contoDiffCambioP,
            ' while -50 or 0 goes to Id_contoDiffCambioA.
            If Euro1 > 0 Then
                CK_Id1 = Id_contoDiffCambioP()
            Else
                CK_Id1 = Id_contoDiffCambioA()
            End If

            .Fields("idconto").Value = CK_Id1

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            ' Badge is written only for accounts where F_UsaBadge is true. Otherwise the field is
            ' left as the table supplies it.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = Badge
            End If

            ' Both the administrative and the competence office take C_Comp1, while idsede takes
            ' the global office.
            .Fields("IdSedeAmm").Value = C_Comp1

            .Fields("idprogettorendiconto").Value = C_Progetto1

            .Fields("IdSedeCompetenza").Value = C_Comp1

            .Fields("IdValuta").Value = C_Valuta1

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            ' -1 is the Visual Basic value for True.
            .Fields("Definito").Value = -1

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("EuroDepositi").Value = 0
            .Fields("EuroPrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("EuroDepositi").Value = Euro1
            .Fields("EuroPrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0


            If .Fields("EuroPrelievi").Value < 0 Then
                .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * (-1)
                .Fields("EuroPrelievi").Value = 0
            End If

            ' A negative amount is moved to the opposite column as a positive value. For example,
            ' Euro1 = -50 gives EuroDepositi 0 and EuroPrelievi 50 on this row.
            If .Fields("EuroDepositi").Value < 0 Then
                .Fields("EuroPrelievi").Value = .Fields("EuroDepositi").Value * (-1)
                .Fields("EuroDepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If

            ' Only when the currency id is 1001 do the currency columns copy the Euro columns. For
            ' any other currency they stay 0.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("EuroDepositi").Value
                .Fields("importoprelievi").Value = .Fields("EuroPrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            ' The ISO code comes from the reporting currency of the rendiconto project, not from
            ' C_Valuta1, and the rate is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With

        ' Saves the first row. It stays uncommitted until CommitTrans.
        rrcd4.Update()

        With rrcd4

            .AddNew()

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale

            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text

            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

            .Fields("Description").Value = ChiusurPerFineEs.DGADescrizione1.Text

            .Fields("Ref_Nr").Value = ""

            .Fields("idconto").Value = C_Conto

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            ' The contact is set only on this row, and only when C_Contatto is not flagged by IsNt
            ' and F_Anagrafica accepts the account.
            If Not IsNothing.IsNt(C_Contatto) And F_Anagrafica(.Fields("idconto").Value) Then
                .Fields("idContatto").Value = C_Contatto
            End If

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = Badge
            End If


            .Fields("idprogettorendiconto").Value = C_Progetto1

            .Fields("IdSedeCompetenza").Value = C_Comp1
            .Fields("IdSedeAmm").Value = C_Comp1
            .Fields("IdValuta").Value = C_Valuta1

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)


            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("EuroDepositi").Value = 0
            .Fields("EuroPrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("EuroDepositi").Value = 0
            ' This row puts Euro1 on the other side from the first row. For example, 50 leaves row
            ' one with EuroDepositi 50 and this row with EuroPrelievi 50, so the entry balances.
            ' With -50 the two sides swap after the sign handling below.
            .Fields("EuroPrelievi").Value = Euro1

            .Fields("AValuta").Value = DValuta

            If .Fields("EuroPrelievi").Value < 0 Then
                .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * (-1)
                .Fields("EuroPrelievi").Value = 0
            End If

            If .Fields("EuroDepositi").Value < 0 Then
                .Fields("EuroPrelievi").Value = .Fields("EuroDepositi").Value * (-1)
                .Fields("EuroDepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If

            .Fields("AValuta").Value = 0
            .Fields("DValuta").Value = 0
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("EuroDepositi").Value
                .Fields("importoprelievi").Value = .Fields("EuroPrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        rrcd4.Update()

        rrcd4.Close()
        cn.CommitTrans()
        ' After the commit the flag is cleared, so an error raised by P_AggiornaLoco goes to the
        ' handler but does not roll anything back.
        TransAperta = False
        P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)
        Exit Sub

dfgh:

        ' The error is shown, any pending rows are discarded and the error is passed to the caller.
        ErrNum = Err.Number
        ' The number and text are saved before Resume, because Resume clears the Err object.
        ErrDesc = Err.Description
        MsgBox(ErrDesc)
        Resume dfghFine
dfghFine:
        ' Errors during cleanup are ignored so that the rollback and the re-raise still happen.
        On Error Resume Next
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' A row that was added but not yet updated is cancelled before the recordset is
            ' closed.
            If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If TransAperta Then cn.RollbackTrans()
        On Error GoTo 0
        ' The original error goes back to the caller after the message box has already been shown.
        Err.Raise(ErrNum, , ErrDesc)


    End Sub


End Module
