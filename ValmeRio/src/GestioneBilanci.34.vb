' Posts a closing move as two linked double-entry transactions. The first enters the amount as a
' deposit on rrcd0's account and a matching withdrawal on a transit account, keeping rrcd0's sede,
' project and currency. The second enters a deposit on the transit account and a withdrawal on
' rrcd0's account under the caller's sede, administrative sede and currency. ChiudiAEco depends on
' shared module state: rrcd0 must sit on the source row, rrcd4 must be open for adding rows and
' rrcd1 must be closed. It fills rrcd4 four times, saving after each row, then stores the pair of
' transaction numbers in partitadoppiaCollegate and passes them to P_AggiornaLocoSerie.
Option Compare Binary
Option Explicit On
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Management
Partial Module GestioneBilanci
    ''' <summary>
    ''' C_Sede, C_SedeAmm and C_Valuta only affect the second transaction. importo, Euro and DValuta
    ''' go into all four rows with their sides mirrored. nr_record, Inizio and Fine are handed back
    ''' to the caller through ByRef. Inizio is only set while IsNt reports it unset, so a caller
    ''' that reuses the same variable over several calls gets the first number in Inizio and the
    ''' latest one in Fine.
    ''' </summary>
    Public Sub ChiudiAEco(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef importo As Double, ByRef Euro As Double, ByRef DValuta As Double, ByRef C_Progetto As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean, ByRef Inizio As Integer, ByRef Fine As Integer)
        ' iii, as it stands after this call, is the transaction number stamped on the next two
        ' rows. The call is repeated before the second pair, so each transaction gets its own
        ' number.
        AggiornaProgressivoPrimaNota(iii)
        nr_record = iii
        ' N_Trans1 is only assigned while IsNt reports it unset, so it keeps the first number it
        ' received. N_Trans2 is always overwritten, so by the end it holds the second
        ' transaction's number. The link record below is built from these two values.
        If IsNt(N_Trans1) Then N_Trans1 = iii
        N_Trans2 = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' First row of the first transaction is a deposit on the source account. Account, group,
        ' competence and administrative sede, reporting project and currency are all copied from
        ' the current rrcd0 row.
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
            Dim ALLEGARE1 As Boolean = False
            ' Badge is copied from rrcd0 only when F_UsaBadge accepts this row's account;
            ' otherwise it is left untouched.
            ALLEGARE1 = F_UsaBadge(.Fields("idconto").Value)
            If ALLEGARE1 = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            Dim Anagrafica As Boolean = False
            Dim UsaAnagrafica As Boolean = False
            ' The contact is taken over only when rrcd0 carries one and F_Anagrafica accepts the
            ' account; in every other case idContatto stays 0.
            Anagrafica = Not IsNt(rrcd0.Fields("idContatto").Value)
            UsaAnagrafica = F_Anagrafica(.Fields("idconto").Value)
            If Anagrafica = True And UsaAnagrafica = True Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' idprogetto is the fixed value 10000001 on all four rows, whatever the source row
            ' holds.
            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            ' Each row is saved with Definito at -1, which is True in VB, and with Spunta and
            ' Correzione at 0.
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' The amount goes in as a deposit here and as a withdrawal on the paired row, so each
            ' transaction balances. Example: importo 100, Euro 80, DValuta 5 gives 100/80/5 on the
            ' deposit side here and on the withdrawal side of the transit row.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            ' Sign normalisation: a negative value is moved, made positive, to the opposite
            ' column. Only one side is nonzero at this point, so at most one check in each pair
            ' fires. Example: importo -100 leaves importodepositi 0 and importoprelievi 100, and
            ' the transit row flips the same way, so the transaction still balances.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            ' When IdValuta is 1001, the importo columns are replaced by the euro columns. For
            ' that currency, importo is ignored and only Euro is posted.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta is derived from the row's idprogettorendiconto through F_ValutaReport and
            ' then F_ValutaIso. TassoCambio is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
        End With
        ' Each row is handed to Cn_rcd1Update right after it is filled, before the next AddNew
        ' starts a new row on the same recordset.
        Call Cn_rcd1Update(rrcd4)
        ' Second row of the first transaction is the balancing withdrawal on the transit account.
        ' It has the same number iii and still uses rrcd0's sede, project and currency.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            ' The account comes from F_IdContoTransitorioE and its group from Conto_Collegato, not
            ' from rrcd0. idContatto stays 0 on this row.
            .Fields("idconto").Value = F_IdContoTransitorioE()

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            Dim ALLEGARE2 As Boolean = False
            ALLEGARE2 = F_UsaBadge(.Fields("idconto").Value)

            If ALLEGARE2 = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' Mirrors the first row: importo and Euro go into the withdrawal columns and DValuta
            ' goes into AValuta.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
        End With
        Call Cn_rcd1Update(rrcd4)
        ' A fresh number is taken for the second transaction. N_Trans1 and Inizio are normally
        ' already set by now, so only N_Trans2, Fine and nr_record move to the new number.
        AggiornaProgressivoPrimaNota(iii)
        nr_record = iii
        If IsNt(N_Trans1) Then N_Trans1 = iii
        N_Trans2 = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' First row of the second transaction is a deposit on the transit account. Here the sede,
        ' administrative sede and currency come from C_Sede, C_SedeAmm and C_Valuta instead of
        ' rrcd0.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = F_IdContoTransitorioE()
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            Dim ALLEGARE3 As Boolean = False
            ALLEGARE3 = F_UsaBadge(.Fields("idconto").Value)
            If ALLEGARE3 = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idprogetto").Value = 10000001
            ' idprogettorendiconto is forced to 10000001, so the IsoValuta lookup on this row and
            ' the next one uses that fixed value rather than rrcd0's project.
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' With C_Valuta 1001, importodepositi stays 0 here, and the IdValuta 1001 block below
            ' then fills it from eurodepositi.
            If C_Valuta = 1001 Then
            Else
                .Fields("importodepositi").Value = importo
            End If
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
        End With
        Call Cn_rcd1Update(rrcd4)
        ' Last row returns the amount to rrcd0's account as a withdrawal, under the caller's sede
        ' and currency. This balances the transit deposit just saved and offsets the first row's
        ' deposit.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            ' Account, group and the contact rule are the same as in the first row, so the source
            ' account ends up with a deposit in the first transaction and a withdrawal in the
            ' second.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idprogetto").Value = 10000001
            .Fields("idContatto").Value = 0
            Dim ALLEGARE As Boolean = False
            Dim Anagrafica As Boolean = False
            Dim UsaAnagrafica As Boolean = False
            Anagrafica = Not IsNt(rrcd0.Fields("idContatto").Value)
            UsaAnagrafica = F_Anagrafica(.Fields("idconto").Value)
            If Anagrafica = True And UsaAnagrafica = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value


            ALLEGARE = F_UsaBadge(.Fields("idconto").Value)

            If ALLEGARE = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            ' As in the previous row, with C_Valuta 1001 the withdrawal is filled later from
            ' europrelievi instead of importo.
            If C_Valuta = 1001 Then
            Else
                .Fields("importoprelievi").Value = importo
            End If

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
        End With
        Call Cn_rcd1Update(rrcd4)
        ' Links the two transactions. The link row is looked up by N_Trans1 and the global sede,
        ' so if N_Trans1 was already set before this call, the existing row for that earlier
        ' number is reused.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            ' rrcd1 must be closed on entry, because ADO raises an error when Open is called on an
            ' open recordset. The pessimistic lock holds the row until Update.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A new link row is only created when none exists. Form receives at most the first 100
            ' characters of nome.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Left(nome, 100)
            End If

            ' All four number columns are cleared first, so an existing row loses any earlier
            ' values in NumeroTransazione2 and NumeroTransazione3. After that, numerotransazione
            ' holds the first transaction and NumeroTransazione1 the second.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
            If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2
            .Update()
            .Close()
        End With
        ' rrcd4 is left closed, so a caller that posts more rows afterwards has to reopen it.
        rrcd4.Close()
        ' P_AggiornaLocoSerie receives the two transaction numbers together with the global sede,
        ' after both transactions and the link row have been written.
        P_AggiornaLocoSerie(N_Trans1, N_Trans2, Id_SedeGlobale)
    End Sub
End Module
