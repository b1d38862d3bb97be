' Posts carry-over transfers in the double-entry table partitadoppia for one project, and for
' project 10000001 one sede, as of a cut-off date. Two series run in turn, each reading a balance
' and writing a pair of opposite rows. The first reads the F_ContoInvii balance and posts it on
' F_ContoTransfers, with the counter row on F_ContoInvii. The second reads the
' F_ContoTransfersDaLoco balance and posts it on that account, again with the counter row on
' F_ContoInvii. Each pair shares one progressive number, kept in N_Trans1 and N_Trans2 and finally
' passed to P_AggiornaLocoSerie. The recordsets rrcd1 and rrcd4, the connection cn, sql and
' DValuta are not local, so each recordset is closed before it is reopened.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Partial Module GestioneBilanci
	
	''' <summary>
	''' The project id 10000001 is handled apart: its balances are also filtered by C_Sede, and its
	''' new rows take C_Sede as their sede, while any other project takes its sede from
	''' Sede_progetto. data is the exclusive cut-off for the balances, DataReg is the date written
	''' on every new row, and descrizione fills Description. The ByRef arguments are only read.
	''' </summary>
	Public Sub AggiornaLgg_TrasfPr(ByRef C_Progetto As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, Optional ByRef C_Sede As Double = 0)
        ' Filled by AggiornaProgressivoPrimaNotaserie and written as numerotransazione on both
        ' rows of a pair, which ties the two opposite rows together.
        Dim ProgrPrimaNota As Double
        Dim Importo As Double
        ' Set to 1001 before each series; rows in this currency copy their euro columns into the
        ' importo columns.
        Dim IDValuta As Integer

        '''''''''''''''''''''''''''''' scrivo il movimento di invio dei soldi alle sedi
        sql = "select sum(Eurodepositi-europrelievi) as Importo, sum(DValuta-AValuta) as DValuta"
        ' Importo is the net euro balance, deposits minus withdrawals, and DValuta is the net of
        ' DValuta minus AValuta. A negative result means the withdrawal or AValuta side is larger.
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii & ")"
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & CStr(C_Progetto)
        ' The sede filter is added only for project 10000001; if C_Sede is omitted it keeps its
        ' default 0, so only rows with idsedecompetenza 0 are summed.
        If C_Progetto = 10000001 Then
            sql = sql & vbCrLf & " and  idsedecompetenza  = " & CStr(C_Sede)
        End If
        ' The comparison is strict, so entries dated exactly on data are left out of the balance.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(data)

        Importo = 0
        ' DValuta is not declared in this procedure, so this call overwrites a shared value.
        DValuta = 0
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' SUM over no matching rows returns one row with Null values. In that case Importo
            ' and DValuta stay 0.
            If Not (.EOF) Then
                If Not IsNt(.Fields("importo").Value) Then
                    Importo = .Fields("importo").Value
                End If
                If Not IsNt(.Fields("DValuta").Value) Then
                    DValuta = .Fields("DValuta").Value
                End If
            End If
            .Close()
        End With
        If IsNt(Importo) Then
            Exit Sub
        End If

        ' The query only provides an updatable recordset on partitadoppia. New rows are appended
        ' to it with AddNew.
        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        IDValuta = 1001
        ' valuta in base alla valuta EURO CEE
        'sistmia i progressivi
        AggiornaProgressivoPrimaNotaserie(ProgrPrimaNota)
        N_Trans1 = ProgrPrimaNota
        rrcd4.AddNew()
        ' New rows carry idprogetto 10000001 whatever the project. The real project goes into
        ' idprogettorendiconto, the column the balance queries filter on.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = IDValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgrPrimaNota
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' First row of the pair: the balance becomes a deposit on F_ContoTransfers, and DValuta
        ' carries the currency balance.
        rrcd4.Fields("eurodepositi").Value = Importo
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("DValuta").Value = DValuta
        ' The six checks below move any negative amount into the opposite column as a positive
        ' value. Example: Importo = -250 gives eurodepositi -250, and the eurodepositi check turns
        ' it into europrelievi 250 and eurodepositi 0. DValuta = -40 likewise becomes AValuta 40.
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        ' IdGruppo is looked up from the account through Conto_Collegato, so idconto must be set
        ' first.
        rrcd4.Fields("idconto").Value = F_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        ' From here to the end of the procedure, a runtime error does not stop execution: it goes
        ' on with the next statement, including the second series' query and updates.
        On Error Resume Next
        ' IdValuta is 1001 on every row written here, so the importo columns become copies of the
        ' euro columns after the sign checks. Example: europrelievi 250 gives importoprelievi 250.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' Stores the ISO code of the report currency of the row's idprogettorendiconto. The
            ' exchange rate is fixed at 1, matching the copy of euro into importo above.
            .Fields("IsoValuta").Value = F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' The finished row goes to Cn_rrcd1Update before AddNew starts the counter row on the same
        ' recordset.
        Cn_rrcd1Update(rrcd4)
        ' Counter row: same project, sede, dates and progressive number, but the balance goes to
        ' europrelievi and AValuta on F_ContoInvii, mirroring the first row. Example: Importo 1000
        ' and DValuta 40 give eurodepositi 1000 and DValuta 40 on F_ContoTransfers. They also give
        ' europrelievi 1000 and AValuta 40 on F_ContoInvii, so the pair nets to zero.
        rrcd4.AddNew()
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = IDValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgrPrimaNota
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' A negative balance flips here too. Importo -250 ends as eurodepositi 250 on this row,
        ' while the first row holds europrelievi 250.
        rrcd4.Fields("europrelievi").Value = Importo
        rrcd4.Fields("AValuta").Value = DValuta
        rrcd4.Fields("DValuta").Value = 0
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("idconto").Value = F_ContoInvii
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        On Error Resume Next
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rrcd1Update(rrcd4)
        ' Closing lets the second series reopen rrcd4 with the same query.
        rrcd4.Close()

        ''''''''''''  ora facciamo la stessa cosa per il loco 



        Importo = 0
        DValuta = 0

        ' Importo and DValuta are reset before this query, so a Null sum leaves them at 0 rather
        ' than at the first series' values.
        sql = "select sum(Eurodepositi-europrelievi) as Importo , sum(DValuta-AValuta) as DValuta"
        sql = sql & vbCrLf & " from partitadoppia"
        ' Second series: the same kind of balance, now on F_ContoTransfersDaLoco, with the same
        ' project, sede and cut-off filters.
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfersDaLoco & ")"
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & CStr(C_Progetto)
        If C_Progetto = 10000001 Then
            sql = sql & vbCrLf & " and  idsedecompetenza  = " & CStr(C_Sede)
        End If
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(data)
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not (.EOF) Then
                If Not IsNt(.Fields("importo").Value) Then
                    Importo = .Fields("importo").Value
                End If
                If Not IsNt(.Fields("DValuta").Value) Then
                    DValuta = .Fields("DValuta").Value
                End If
            End If
            .Close()
        End With
        If IsNt(Importo) Then
            Exit Sub
        End If

        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        IDValuta = 1001
        ' valuta in base alla valuta EURO CEE
        'sistmia i progressivi
        AggiornaProgressivoPrimaNotaserie(ProgrPrimaNota)
        ' A new progressive was drawn for this pair. N_Trans1 is filled here only when IsNt
        ' reports it empty, otherwise it keeps the first series' number. N_Trans2 always takes the
        ' new one.
        If IsNt(N_Trans1) Then
            N_Trans1 = ProgrPrimaNota
        End If
        N_Trans2 = ProgrPrimaNota
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = IDValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgrPrimaNota
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' The first row of this pair posts the balance as a deposit on F_ContoTransfersDaLoco
        ' itself, the account the sum was read from.
        rrcd4.Fields("eurodepositi").Value = Importo
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("DValuta").Value = DValuta
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("idconto").Value = F_ContoTransfersDaLoco
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        On Error Resume Next
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rrcd1Update(rrcd4)
        ' The counter row is written as in the first series. The balance goes to europrelievi and
        ' AValuta, and idconto is set to F_ContoInvii below.
        rrcd4.AddNew()
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = IDValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = ProgrPrimaNota
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = Importo
        rrcd4.Fields("AValuta").Value = DValuta
        rrcd4.Fields("DValuta").Value = 0
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("idconto").Value = F_ContoInvii
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        ' Error skipping is already in force from the first series, so this statement leaves
        ' behaviour unchanged.
        On Error Resume Next
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rrcd1Update(rrcd4)
        ' Both pairs are saved and rrcd4 is closed before the two progressive numbers and
        ' Id_SedeGlobale are handed on. The rows those numbers identify therefore already exist
        ' when the next step runs.
        rrcd4.Close()
        '''''''''''''''''''''''''FINE SERIE LOCO
        ' qui spostiamo le serie date automaticamente alla sede in alla quale si è appena aperto il progetto
        P_AggiornaLocoSerie(N_Trans1, N_Trans2, Id_SedeGlobale)
    End Sub
End Module
