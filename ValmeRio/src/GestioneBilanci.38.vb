' Posts a closing entry as a balanced pair of journal rows and records the pair in a link table.
' ChiudiGConti takes a new transaction number from AggiornaProgressivoPrimaNota. It writes a
' withdrawal row on the account of the current rrcd0 row and a matching deposit row on the account
' passed in, both through rrcd4, then creates or reuses the link row through rrcd1. It relies on
' shared module state: rrcd0 must sit on the source row and rrcd4 must already be open, while iii,
' N_Trans1, N_Trans2 and Sede_Passaggio are written here. rrcd4 ends closed whether the call
' succeeds or fails, so it has to be reopened before each call.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Data.OleDb
Imports System.Management

Partial Module GestioneBilanci

    ''' <summary>
    ''' importo and Euro go as given to the first row's withdrawal columns and to the second row's
    ''' deposit columns; a negative amount ends up on the opposite side of each row. nr_record,
    ''' Inizio and Fine hand the transaction number back to the caller, so across a run Inizio and
    ''' Fine bracket the numbers posted.
    ''' </summary>
    Public Sub ChiudiGConti(ByVal C_ContoCCG As Double, ByRef importo As Double, ByRef Euro As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByVal Nome As String, ByRef nr_record As Double, ByRef Inizio As Integer, ByRef Fine As Integer)
        ' Any error shows its message, stops the posting and passes the error on to the caller,
        ' which keeps the row for a later run.
        On Error GoTo False1

        ' iii receives the new transaction number here; both journal rows and the link row use it,
        ' so the pair shares one numerotransazione.
        Call AggiornaProgressivoPrimaNota(iii)

        nr_record = iii

        ' Inizio is set only when IsNt returns True for it, so the first posting of a run fixes
        ' the start and later calls keep it, while Fine always moves to the latest number.
        If IsNt(Inizio) = True Then
            Inizio = iii
        End If

        ' Both link numbers get the same value; the link row below stores them in
        ' numerotransazione and NumeroTransazione1.
        N_Trans1 = iii
        N_Trans2 = iii

        Sede_Passaggio = Id_SedeGlobale


        If IsNt(Inizio) = True Then
            Inizio = iii
        End If
        Fine = iii

        ' First leg: account, group, site and reporting project come from the current rrcd0 row,
        ' and the amount goes on the withdrawal side.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            ' Badge is copied only for accounts that F_UsaBadge accepts, and the contact only when
            ' rrcd0 has one and F_Anagrafica accepts the account; otherwise idContatto stays 0.
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) = True Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = False
            .Fields("Correzione").Value = False
            .Fields("Definito").Value = True

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("dvaluta").Value = 0
            .Fields("avaluta").Value = 0


            ' dvaluta and avaluta are always 0 at this point, so their sign checks never fire.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            ' A negative value moves to the other column as a positive one. Example: importo = -50
            ' and Euro = -40 give ImportoDepositi 50 and EuroDepositi 40, with both withdrawal
            ' columns 0. The second check of each pair cannot undo the first, because the value it
            ' then sees is 0 or positive.
            If .Fields("EuroPrelievi").Value < 0 Then
                .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * -1
                .Fields("EuroPrelievi").Value = 0
            End If
            If .Fields("EuroDepositi").Value < 0 Then
                .Fields("EuroPrelievi").Value = .Fields("EuroDepositi").Value * -1
                .Fields("EuroDepositi").Value = 0
            End If


            If .Fields("ImportoPrelievi").Value < 0 Then
                .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                .Fields("ImportoPrelievi").Value = 0
            End If
            If .Fields("ImportoDepositi").Value < 0 Then
                .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * -1
                .Fields("ImportoDepositi").Value = 0
            End If

            ' With idValuta 1001 the amount columns mirror the euro columns after the sign swap,
            ' so for that id the importo argument is not kept.
            If .Fields("idValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("EuroDepositi").Value
                .Fields("ImportoPrelievi").Value = .Fields("EuroPrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta comes from the report currency of the reporting project, not from
            ' IdValuta, and TassoCambio is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("EuroDepositi").Value
                .Fields("ImportoPrelievi").Value = .Fields("EuroPrelievi").Value
            End If

            .Update()
        End With

        ' Second leg: same transaction and date on C_ContoCCG, whose group and project come from
        ' Conto_Collegato and Progetto_Collegato rather than from rrcd0; the amounts sit on the
        ' deposit side so the two rows balance.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""

            ' No contact is copied on this leg, so idContatto stays 0.
            .Fields("idContatto").Value = 0

            .Fields("idconto").Value = C_ContoCCG

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = False
            .Fields("Correzione").Value = False
            .Fields("Definito").Value = True

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' Example: importo = 120 and Euro = 100 give ImportoDepositi 120 and EuroDepositi 100
            ' here, against ImportoPrelievi 120 and EuroPrelievi 100 on the first leg.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("dvaluta").Value = 0
            .Fields("avaluta").Value = 0

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("EuroPrelievi").Value < 0 Then
                .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * -1
                .Fields("EuroPrelievi").Value = 0
            End If
            If .Fields("EuroDepositi").Value < 0 Then
                .Fields("EuroPrelievi").Value = .Fields("EuroDepositi").Value * -1
                .Fields("EuroDepositi").Value = 0
            End If


            If .Fields("ImportoPrelievi").Value < 0 Then
                .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                .Fields("ImportoPrelievi").Value = 0
            End If
            If .Fields("ImportoDepositi").Value < 0 Then
                .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * -1
                .Fields("ImportoDepositi").Value = 0
            End If


            If .Fields("idValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("EuroDepositi").Value
                .Fields("ImportoPrelievi").Value = .Fields("EuroPrelievi").Value
            End If


            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .fields("IsoValuta").value=F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


            If .Fields("IdValuta").Value = 1001 Then
                .Fields("ImportoDepositi").Value = .Fields("EuroDepositi").Value
                .Fields("ImportoPrelievi").Value = .Fields("EuroPrelievi").Value
            End If

            .Update()
        End With


        With rrcd1
            ' The link row is keyed by transaction number and site: an existing row is reused, and
            ' a new one gets idsede and the form name cut to 100 characters. The keyset cursor
            ' with pessimistic locking lets the row be edited in place.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = True Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Left(Nome, 100)
            End If

            ' All four numbers are reset first, so slots left over from an earlier link row end at
            ' 0 and only the numbers set below remain.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0


            If IsNt(N_Trans1) = False Then .Fields("numerotransazione").Value = N_Trans1
            If IsNt(N_Trans2) = False Then .Fields("NumeroTransazione1").Value = N_Trans2

            .Update()
            .Close()
        End With
        ' rrcd4 is closed here, so the caller must reopen it before the next call.
        rrcd4.Close()

        Exit Sub
' Pending AddNew edits are cancelled before each recordset is closed, so a half-filled row is
' discarded rather than left pending. Rows already saved by Update stay in the table, and the
' original exception is then rethrown.
False1:
        Dim exErr As Exception = Err.GetException()
        MsgBox(Err.Description)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw exErr
    End Sub

End Module
