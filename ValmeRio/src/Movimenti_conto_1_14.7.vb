' Loads the lookup lists of a movements form (contacts, projects, offices, currencies) and sets
' each list's shown text from shared filter values such as Id_conto, Id_Fornitore, Id_FiltraP and
' Id_Valuta. When a supplier id is set, the load step takes the account and group from the
' contact's registry type, not from the account passed in. InizializzaTabella then rebuilds a
' per-machine work table, TempMov followed by NomePc, by copying the PartitaDoppia rows that pass
' the same filters and a date window. It skips rows whose transaction number and office match a
' BusteTesta row. It reads C_Valuta, Id_conto and the filter ids, and the load step fills or
' resets C_Valuta, Id_conto and C_Progetto.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Movimenti_conto_1_14
	Inherits System.Windows.Forms.Form

    Private Sub Movimenti_conto_1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormMovimenti_conto_1()
        ' The currency and project selections start at zero, so a value left from an earlier
        ' opening does not narrow the currency list or the project text.
        C_Valuta = 0
        C_Progetto = 0

        C_Valuta = 0

        ' From here on, a failing list load or lookup is skipped and the form still opens with
        ' whatever was filled.
        On Error Resume Next

        ' Both contact lists get the same query: text nomesocietà, value idcontatto, ordered by
        ' company name.
        CaricaValoriControlli.CaricaCB((DataCombo5), "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

        CaricaValoriControlli.CaricaCB((DataCombo8), "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

        CaricaValoriControlli.CaricaCB((DataCombo1), "SELECT id, titolobreve,idsede from progetti order by titolobreve ", "titolobreve", "id")

        CaricaValoriControlli.CaricaCB((ComboBox1), "SELECT id, titolobreve,idsede from progetti order by titolobreve ", "titolobreve", "id")

        ' One office query feeds five lists. Each shows Città and stores IdSede.
        sql = "SELECT idsede,Città from elencosedi order by città "

        CaricaValoriControlli.CaricaCB((DataCombo3), sql, "Città", "IdSede")
        CaricaValoriControlli.CaricaCB((DataCombo6), sql, "Città", "IdSede")
        CaricaValoriControlli.CaricaCB((DataCombo7), sql, "Città", "IdSede")

        CaricaValoriControlli.CaricaCB((DataCombo2), sql, "Città", "idSede")

        sql = "SELECT idsede,Città from elencosedi order by città "

        CaricaValoriControlli.CaricaCB((DataCombo4), sql, "Città", "idSede")
        On Error Resume Next
        ' For a supplier, the account comes from its registry type. IDConto becomes Id_conto and
        ' idconto1 becomes the new group. If the contact has no row, the field reads fail and the
        ' earlier values stay.
        If Not IsNothing.IsNt(Id_Fornitore) Then
            ModuliUniversali.TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica,"
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " tipoanagrafica.TipoAnagrafe, "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " tipoanagrafica.IDConto, "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " tipoanagrafica.idconto1, "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " contatti.IdContatto "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " FROM contatti "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " INNER JOIN "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " where "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " idcontatto = " & Id_Fornitore & ";"
            ' Keyset cursor with pessimistic locking, although the record is only read and then
            ' closed.
            rrcd21.Open(ModuliUniversali.TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            Id_conto = rrcd21.Fields("idconto").Value

            Id_Gruppo_Nuovo = rrcd21.Fields("idconto1").Value

            Id_Contatto_Nuovo = Id_Fornitore
            Id_Conto_Nuovo = Id_conto
            rrcd21.Close
        End If

        ' The currency list offers only currencies that occur in this account's movements, one
        ' entry per IdValuta. The left join keeps an IdValuta that has no row in valute, shown
        ' with an empty description.
        ModuliUniversali.TblInput = " SELECT  partitadoppia.IdValuta, "
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " valute.Descrizione"
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " FROM partitadoppia left JOIN"
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " valute ON valute.Id = partitadoppia.IdValuta"
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " where partitadoppia.idconto=" & Id_conto
        ' A project filter narrows the currency list and also becomes C_Progetto, which sets the
        ' project text further down.
        If Not IsNothing.IsNt(Id_FiltraP) Then
            C_Progetto = Id_FiltraP
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " and "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & " idprogettorendiconto = "
            ModuliUniversali.TblInput = ModuliUniversali.TblInput & Id_FiltraP
        End If
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " GROUP BY partitadoppia.IdValuta, "
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " valute.Descrizione"
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " ORDER BY "
        ModuliUniversali.TblInput = ModuliUniversali.TblInput & " valute.Descrizione"
        CaricaValoriControlli.CaricaCB((DCValute), ModuliUniversali.TblInput, "Descrizione", "IdValuta")

        ' The account's idprogetto becomes the competence project only when it is above 10000001.
        ' Otherwise C_ProgettoCompetenza keeps its earlier value, and the budget lookup below uses
        ' it.
        If CDbl(CaricaValoriControlli.CaricaValore("conti", "idprogetto", "IdConto", Id_conto)) > 10000001 Then

            C_ProgettoCompetenza = (CaricaValoriControlli.CaricaValore("conti", "idprogetto", "IdConto", Id_conto))
        End If

        Descrizione.Text = CaricaValoriControlli.CaricaValore("Conti", "nomeconto", "Idconto", Id_conto)
        ' The budget shows 0 unless the account's idmastro is 4. Then Valore_budget for the
        ' competence project and account is shown with two decimals, for example 1234.5 appears as
        ' 1,234.50 under a locale that uses a comma for thousands.
        S_budget.Text = "0"
        If CDbl(CaricaValoriControlli.CaricaValore("Conti", "idmastro", "Idconto", Id_conto)) = 4 Then
            S_budget.Text = FormatNumber(GestisciBudgetTmp.Valore_budget(C_ProgettoCompetenza, Id_conto), 2)
        End If
        ' For a supplier the description becomes the company name, replacing the account name set
        ' above.
        If Not IsNothing.IsNt(Id_Fornitore) Then

            Id_Contatto_Nuovo = Id_Fornitore
            Id_Conto_Nuovo = Id_conto
            Descrizione.Text = CaricaValoriControlli.CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Fornitore)
        End If
        ' Each list's text is looked up from its stored id. A missing id leaves whatever
        ' CaricaValore returns for no match.
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)

        DataCombo4.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm_Nuova)

        DataCombo1.Text = CaricaValoriControlli.CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)

        DataCombo2.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)

        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)
        DataCombo5.Text = CaricaValoriControlli.CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)

        ' The three office filter lists show the current location, competence and administration
        ' filters, in that order of assignment.
        DataCombo7.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraI)
        DataCombo3.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)
        DataCombo6.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)

        ComboBox1.Text = CaricaValoriControlli.CaricaValore("Progetti", "Titolobreve", "id", Id_FiltraP)

        ' A preset currency becomes C_Valuta, which InizializzaTabella uses to filter the copied
        ' movements.
        If Not IsNothing.IsNt(Id_Valuta) Then
            C_Valuta = Id_Valuta
            DCValute.Text = CaricaValoriControlli.CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        ' Clears the item text set above, so the item list opens empty whatever Id_Conto_Nuovo
        ' holds.
        DCBItem.Text = ""
    End Sub
    Private Sub InizializzaTabella()
        On Error Resume Next
        Dim T As Date
        Dim dataInizioPeriodo As Date
        Dim usaPeriodo As Boolean = False
        ' For a project id above 10000001, the competence office filter is forced to the project's
        ' office and shown in its list. Because the operator is And, both tests are evaluated.
        If Not IsNothing.IsNt(Id_FiltraP) And Id_FiltraP > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Id_FiltraP)
            Id_FiltraC = C_SedeCompetenza
            DataCombo3.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_FiltraC)
        End If
		' NULL amounts in the source are set to zero first, because the matching work table
		' columns are NOT NULL and the copy would fail on a NULL.
		Sql = "Update PartitaDoppia set ImportoDepositi =0 Where ImportoDepositi IS NULL"
        cn.Execute(sql)
		Sql = "Update PartitaDoppia set ImportoPrelievi =0 Where ImportoPrelievi IS NULL"
        cn.Execute(sql)

        Sql = "Update PartitaDoppia set EuroDepositi =0 Where EuroDepositi IS NULL"
        cn.Execute(sql)

        Sql = "Update PartitaDoppia set EuroPrelievi =0 Where EuroPrelievi IS NULL"
        cn.Execute(sql)
        ' The old work table is dropped while errors are still ignored, so a missing table does
        ' not stop the rebuild.
        sql = "Drop TABLE [TempMov" & NomePc & "]"
        cn.Execute(sql)
        ' From here any failure shows its message, saves the statement through SalvaInTxtComando
        ' and continues with the next line.
        On Error GoTo L0
        ' The table name carries NomePc, so each machine name gets its own work table.
        sql = "CREATE TABLE [TempMov" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL  IDENTITY (1, 1)"
        sql = sql & vbCrLf & ", [Sel] bit not NULL default '0'"
        sql = sql & vbCrLf & ", [IdTransazione] int NULL"
        sql = sql & vbCrLf & ", [DataTransazione] smalldatetime NULL"
        sql = sql & vbCrLf & ", [NumeroTransazione] int NULL"
        sql = sql & vbCrLf & ", [Description] nvarchar (255) NULL"
        sql = sql & vbCrLf & ", [Ref_Nr] nvarchar (255) NULL"
        sql = sql & vbCrLf & ", [IdValuta] int NULL"
        sql = sql & vbCrLf & ", [ImportoDepositi] Decimal(18,2) not NULL default 0"
        sql = sql & vbCrLf & ", [ImportoPrelievi] Decimal(18,2) not NULL default 0"
        sql = sql & vbCrLf & ", [EuroDepositi] Decimal(18,2) not NULL default 0"
        sql = sql & vbCrLf & ", [EuroPrelievi] Decimal(18,2) not NULL default 0"
        sql = sql & vbCrLf & ", [IdProgettoRendiconto] int NULL"
        sql = sql & vbCrLf & ", [Spunta] bit  NULL"
        sql = sql & vbCrLf & ", [IdSede] int NULL"
        sql = sql & vbCrLf & ", [IdConto] int NULL"
        sql = sql & vbCrLf & ", [IdContatto] int NULL"
        sql = sql & vbCrLf & ", [Badge] nvarchar (20) NULL"
        sql = sql & vbCrLf & ", [SezIva] int NULL"
        sql = sql & vbCrLf & ", [DataReport] smalldatetime NULL"
        sql = sql & vbCrLf & ", [IdProgetto] int NULL"
        sql = sql & vbCrLf & ", [idGruppo] int NULL"
        sql = sql & vbCrLf & ", [IdSedeCompetenza] int NULL"
        sql = sql & vbCrLf & ", [idSedeAmm] int NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Every copied row starts unselected: Sel is inserted as 0 and the identity column numbers
        ' the rows from 1.
        sql = "INSERT INTO [TempMov" & NomePc & "] ("
        sql = sql & vbCrLf & " Sel "
        sql = sql & vbCrLf & ", IDTransazione"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", NumeroTransazione"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", Ref_Nr"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ",  EuroDepositi"
        sql = sql & vbCrLf & ",  EuroPrelievi"
        sql = sql & vbCrLf & ", idprogettorendiconto"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContatto "
        sql = sql & vbCrLf & ", badge"
        sql = sql & vbCrLf & ", seziva"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0, IDTransazione"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", NumeroTransazione"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", Ref_Nr"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ",  EuroDepositi"
        sql = sql & vbCrLf & ",  EuroPrelievi"
        sql = sql & vbCrLf & ", idprogettorendiconto"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContatto "
        sql = sql & vbCrLf & ", badge"
        sql = sql & vbCrLf & ", seziva"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia AS P "
        sql = sql & vbCrLf & " where "
        ' A supplier filter replaces the account filter, so a supplier's movements on any account
        ' are copied.
        If Not IsNothing.IsNt(Id_Fornitore) Then
            sql = sql & vbCrLf & " (P.idcontatto=" & Id_Fornitore & ")"
        Else
            sql = sql & vbCrLf & " (P.idconto=" & Id_conto & ")"
        End If
		If Not IsNothing.IsNt(Id_FiltraP) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idprogettorendiconto = " & Id_FiltraP & " ) "
        End If
        If Not IsNothing.IsNt(C_Badge) Then
            sql = sql & vbCrLf & " and "
            ' The badge is matched with LIKE, so wildcard characters in C_Badge act as patterns.
            sql = sql & vbCrLf & "( P.badge like '" & C_Badge & "' ) "
        End If
        If Not IsNothing.IsNt(Id_FiltraC) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idsedecompetenza = " & Id_FiltraC & " ) "
        End If
        If Not IsNothing.IsNt(Id_FiltraA) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idsedeamm = " & Id_FiltraA & " ) "
        End If
        If Not IsNothing.IsNt(Id_FiltraI) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( P.idsede = " & Id_FiltraI & " ) "
        End If
        If Not IsNothing.IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "( idValuta = " & C_Valuta & " ) "
        End If
        ' T is the balance date, and an empty start date defaults to F_DataEsercizio.
        T = F_DataBilancio()
        If IsNothing.IsNt(DataInizio.Text) Then
            DataInizio.Text = F_DataEsercizio()
        End If

        If Not IsNothing.IsNt(DataInizio.Text) Then
            dataInizioPeriodo = (DataInizio.Text)
        Else
            DataInizio.Text = F_DataEsercizio()
        End If
        ' A start date earlier than the balance date is replaced by F_DataEsercizio. An unparsed
        ' start leaves dataInizioPeriodo at its default, which also compares as earlier.
        If DateTime.Compare(dataInizioPeriodo, T) < 0 Then
            DataInizio.Text = F_DataEsercizio()
        End If
        ' With a start date but no end date, rows are kept only when they fall strictly after T,
        ' not after DataInizio. T is written as yyyyMMdd HH:mm:ss with the invariant culture, so
        ' the literal does not depend on the local date format.
        If Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (P.datatransazione > '" & T.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "')"
        Else
            ' With both dates the range is inclusive at both ends and is bound through two
            ' parameters instead of literals.
            If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & "( datatransazione  between ? and ? ) "
                usaPeriodo = True
            End If
        End If
        ' Movements whose transaction number and office match a BusteTesta row are left out of the
        ' copy.
        sql = sql & vbCrLf & " AND NOT EXISTS ("
        sql = sql & vbCrLf & " SELECT NUMEROTRANSAZIONE FROM BusteTesta "
        sql = sql & vbCrLf & " where Numerotransazione = p.numeroTransazione and idsedelocale = p.idsede "
        sql = sql & vbCrLf & ") "
        ' The parameters are added in the order of the two question marks: start first, then end.
        ' Each is converted from the text boxes with CDate.
        If usaPeriodo Then
            Dim cmdPeriodo As New ADODB.Command
            cmdPeriodo.ActiveConnection = cn
            cmdPeriodo.CommandText = sql
            cmdPeriodo.Parameters.Append(cmdPeriodo.CreateParameter("DataInizio", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, CDate(DataInizio.Text)))
            cmdPeriodo.Parameters.Append(cmdPeriodo.CreateParameter("DataFine", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, CDate(DataFine.Text)))
            cmdPeriodo.Execute()
        Else
            cn.Execute(sql)
        End If
        Exit Sub
' Error handler for the create and insert steps. Resume Next continues after the statement that
' failed.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
