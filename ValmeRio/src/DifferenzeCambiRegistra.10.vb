' Builds a per-computer scratch table for exchange-difference entries, posts one exchange
' difference as a pair of opposite double-entry rows, and sets the form's captions for the client
' language. CreaTabellaDifCambi drops and recreates a table named PartitaDoppiaDiffCambi followed
' by NomePc, through the shared sql string and connection cn. Aggiorna_LggDC reads grid row C_rig,
' the amount in Differenza and the date and description fields. It then writes two rows into
' PartitaDoppia under one transaction and one registration number, and updates N_regI and N_RegF.
' TraduciFormDifferenzeCambiRegistra sets the default text of Descrizione, which Aggiorna_LggDC
' stores as each row's Description.
Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form

    Private Sub CreaTabellaDifCambi()
        ' Errors are ignored so that a DROP on a first run, when no such table exists yet, does
        ' not stop the CREATE below; a failing CREATE is passed over the same way.
        On Error Resume Next
        ' The table name ends with NomePc, so each distinct NomePc value gets its own table and
        ' rebuilding one leaves the others untouched.
        sql = "DROP TABLE  PartitaDoppiaDiffCambi" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE  PartitaDoppiaDiffCambi" & NomePc & "("
        ' IDTransazione is filled by the server, starting at 1 and rising by 1 for each row, so
        ' inserts into this table must not supply it.
        sql = sql & vbCrLf & " IDTransazione int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,NumeroTransazione int NULL"
        sql = sql & vbCrLf & " ,DataTransazione datetime NULL"
        sql = sql & vbCrLf & " ,IDConto int NULL"
        sql = sql & vbCrLf & " ,IDContatto int NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,ImportoDepositi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,ImportoPrelievi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,Description nvarchar (60)  NULL"
        sql = sql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,DareRendiconto numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,AvereRendiconto numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,EuroDepositi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,EuroPrelievi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,IdProgetto int NULL"
        sql = sql & vbCrLf & " ,DataReport datetime NULL"
        sql = sql & vbCrLf & " ,Spunta smallint NULL"
        sql = sql & vbCrLf & " ,Correzione smallint NULL"
        sql = sql & vbCrLf & " ,Definito smallint NULL"
        sql = sql & vbCrLf & " ,IdSede int NULL"
        sql = sql & vbCrLf & " ,IdProgettoAdmin int NULL"
        sql = sql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        sql = sql & vbCrLf & " ,idSedeLocale int NULL"
        sql = sql & vbCrLf & " ,idprogettorendiconto int NULL"
        sql = sql & vbCrLf & " ,idgruppo int NULL"
        sql = sql & vbCrLf & " ,SezIva int NULL"
        sql = sql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        sql = sql & vbCrLf & " ,NumeroFattura int NULL"
        sql = sql & vbCrLf & " ,NumeroFatturaAcquisto nvarchar (15)  NULL"
        sql = sql & vbCrLf & " ,DataFattura datetime NULL"
        sql = sql & vbCrLf & " ,TraIva int NULL"
        sql = sql & vbCrLf & " ,Aliquota float   NULL"
        sql = sql & vbCrLf & " ,QuotaDeduzione float   NULL"
        sql = sql & vbCrLf & " ,TassoCambio float   NULL"
        sql = sql & vbCrLf & " ,IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & " ,IdSedeAmm int NULL"
        ' The InforEuro and Uic euro amounts keep two decimals, while EuroDepositi and
        ' EuroPrelievi above keep four.
        sql = sql & vbCrLf & " ,EuroDepositiInforEuro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroPrelieviInforEuro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroDepositiUic Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroPrelieviUic Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroCont Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,eurobilancio Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroReport Decimal (18,2) NULL "
        ' Seleziona and both DiffCambio columns are NOT NULL with a default of zero, so rows
        ' inserted without them start unselected and with no difference.
        sql = sql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,DiffCambioInforEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,DiffCambioUic DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Badge nchar (20)  NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        sql = sql & vbCrLf & " )"
        ' When the DROP failed and the table still exists, this CREATE fails as well and the
        ' existing table stays as it was, with no error shown.
        cn.Execute(sql)
    End Sub
    Private Sub Aggiorna_LggDC()
        ' Nothing is posted when IsNt holds for Differenza, and this check runs before any
        ' recordset is opened or any number is taken.
        If IsNt(Differenza) Then Exit Sub
        ' The filter on idtransazione = 0 serves a keyset that this method uses only to append
        ' rows with AddNew.
        sql = "select * from PartitaDoppia where idtransazione =0"
        ' rrcd4 is opened before the error handler is set, so a failure in Open goes straight to
        ' the caller without the cleanup at ErrLggDC.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' InTransazione tells the handler whether BeginTrans has run, so RollbackTrans is called
        ' only on a started transaction.
        Dim InTransazione As Boolean = False
        Dim Num As Double
        ' A failure drops the pending entry, undoes the pair, closes rrcd4 and is passed on to the
        ' caller.
        On Error GoTo ErrLggDC
        ' Both rows below are stored with this Num; N_RegF always takes it, while N_regI takes it
        ' only when IsNt holds for N_regI.
        AggiornaProgressivoPrimaNotaserie(Num)
        If IsNt(N_regI) Then N_regI = Num
        N_RegF = Num
        Dim Conto As Integer
        ' A positive Differenza puts the offset on Id_contoRischiCambioNReal; zero or negative
        ' uses Id_contoFdoRischiCambioP.
        If Differenza > 0 Then
            Conto = Id_contoRischiCambioNReal()
        Else
            Conto = Id_contoFdoRischiCambioP()
        End If

        'modo americano: 1 Euro in dollari - se diff positiva è minore di 0, riporta a deposito, deve uscire denaro
        cn.BeginTrans()
        ' The flag is set right after BeginTrans, so an error raised by BeginTrans itself triggers
        ' no rollback.
        InTransazione = True
        ' The first row goes to the account of grid row C_rig and carries that row's currency,
        ' contact, project and offices.
        rrcd4.AddNew()
        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(C_rig).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idContatto").Value = DataGrid1.Rows(C_rig).Cells("idContatto").Value
        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        Dim IdPrgRendiconto As Double = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        ' Values above 10000001 take the competence office from Sede_progetto; for example
        ' 10000002 does, while 10000001 itself uses the grid's idsedecompetenza.
        If IdPrgRendiconto > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(IdPrgRendiconto)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(C_rig).Cells("idsedecompetenza").Value
        End If
        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(C_rig).Cells("idsedeamm").Value
        rrcd4.Fields("idconto").Value = DataGrid1.Rows(C_rig).Cells("idconto").Value
        ' IdGruppo and idprogetto are looked up from the account just stored, so idconto must be
        ' set before these two lines.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        ' For accounts where F_UsaBadge holds, the grid's badge is stored and the contact set
        ' above is overwritten with 0.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = DataGrid1.Rows(C_rig).Cells("Badge").Value
            rrcd4.Fields("idcontatto").Value = 0
        End If
        ' The single DataTransazione text supplies the report, transaction and invoice dates
        ' alike.
        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text
        ' Id_SedeGlobale is the office on both rows and is also handed to P_AggiornaLoco after the
        ' commit.
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Num
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("Description").Value = Descrizione.Text
        'metto avere contatto
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Only the euro columns carry the amount, while both currency amounts stay 0. With
        ' Differenza = 12.5 this row gets eurodepositi 12.5; with -8 it gets europrelievi 8, the
        ' sign removed.
        If Differenza > 0 Then
            'se positiva
            rrcd4.Fields("eurodepositi").Value = Differenza
            rrcd4.Fields("europrelievi").Value = 0
        Else
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = -Differenza
        End If
        rrcd4.Update()
        'metto dare progetto 5 - in euro  europrelievi se positiva e eurodepositi se negativa - perchè taglio il deposito - grazie a questa scrittura diventa saldo attivo.
        rrcd4.AddNew()

        ' The second row reuses Num, the dates and the description on the offset account Conto,
        ' with no contact, and mirrors the first row's amount on the other side.
        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(C_rig).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = Num
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = Conto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        IdPrgRendiconto = DataGrid1.Rows(C_rig).Cells("idprogettorendiconto").Value
        ' Same competence-office rule as in the first row, read again from the grid.
        If IdPrgRendiconto > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(IdPrgRendiconto)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(C_rig).Cells("idsedecompetenza").Value
        End If
        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(C_rig).Cells("idsedeamm").Value

        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' Sides are swapped from the first row: 12.5 becomes europrelievi 12.5 and -8 becomes
        ' eurodepositi 8, so the two rows cancel each other in euro.
        If Differenza > 0 Then
            'se positiva
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = Differenza
        Else
            rrcd4.Fields("eurodepositi").Value = -Differenza
            rrcd4.Fields("europrelievi").Value = 0
        End If
        ' The badge rule is applied to Conto; idContatto is already 0 here, so only Badge changes.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = DataGrid1.Rows(C_rig).Cells("Badge").Value
            rrcd4.Fields("idcontatto").Value = 0
        End If
        rrcd4.Update()
        ' Both rows are committed together, and an error at any point before this rolls back both.
        cn.CommitTrans()
        InTransazione = False
        rrcd4.Close()
        ' Error trapping is reset before P_AggiornaLoco, so a failure there goes straight to the
        ' caller and does not undo the committed pair.
        On Error GoTo 0
        P_AggiornaLoco(Num, Id_SedeGlobale)
        Exit Sub
ErrLggDC:
        ' Number and description are captured first, so the cleanup calls below cannot change what
        ' is raised again.
        Dim NrErr As Integer = Err.Number
        Dim DescErr As String = Err.Description
        ' Only a row still being added is cancelled; after a completed Update the edit mode is
        ' already none and this is skipped.
        If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        If InTransazione Then cn.RollbackTrans()
        rrcd4.Close()
        Err.Raise(NrErr, , DescErr)
    End Sub
    Private Sub TraduciFormDifferenzeCambiRegistra()
        ' Errors are ignored, so each caption assignment is still attempted when an earlier one
        ' fails.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                ' This overwrites Descrizione, so calling the method again after the user edits
                ' the description replaces their text with the default.
                Descrizione.Text = "Exchange Difference EOP"
                DGADescrizione.Text = "Rounding"
                Label1.Text = "Last Rcd. Number"
                Label10.Text = "Entered incomes from exchange diff."
                Label110.Text = "Start Date"
                Label111.Text = "Differences Not Realised"
                Label112.Text = "B.Item"
                Label12.Text = "Record Date"
                Label13.Text = "Project"
                Label14.Text = "Currency"
                Label15.Text = "Branch"
                Label16.Text = "Description"
                Label2.Text = "End Date"
                Label21.Text = "Exchange differences"
                Label27.Text = "Exchange differences"
                Label3.Text = "Total selected exchange diff."
                Label4.Text = "Description"
                Label5.Text = "Exch Diff. Entered"
                Label6.Text = "Fund For Change Diff Risk"
                Label7.Text = "Total"
                Label8.Text = "C/A Rounding"
                Label9.Text = "Entered losses from exchange diff."
                Option1.Text = "InforEuro"
                Option4.Text = "Official Exchange Rate"
                TabPage1.Text = "Roundings and small differences from exchanges"
                TabPage2.Text = "Record Exchange Differences"
            Case "ES"
                Descrizione.Text = "Diferença cambial EOP"
                DGADescrizione.Text = "Arredondamento"
                Label1.Text = "Último Número de inscripción."
                Label10.Text = "Receitas lançadas para diferença cambial (F6)"
                Label110.Text = "Fecha De Inicio"
                Label111.Text = "Diferencias no realizadas"
                Label112.Text = "Rubro"
                Label12.Text = "Fecha de Registro"
                Label13.Text = "Proyecto"
                Label14.Text = "Moneda"
                Label15.Text = "Rama"
                Label16.Text = "Descripción"
                Label2.Text = "Fecha Final"
                Label21.Text = "Diferencias de cambio"
                Label27.Text = "Diferencias de cambio"
                Label3.Text = "Total Dif Cambio Seleccionado"
                Label4.Text = "Descripción"
                Label5.Text = "Diff de Cambio"
                Label6.Text = "Fondo Por Dif de Cambio"
                Label7.Text = "Monto Global"
                Label8.Text = "Arredondamento C/A"
                Label9.Text = "Pérdidas introducidas de intercambio diff."
                Option1.Text = "InforEuro"
                Option4.Text = "Tipo de cambio oficial"
                TabPage1.Text = "Redondeos y pequeñas diferencias de cambio"
                TabPage2.Text = "Diferencias cambiarias récord"
            Case "PO"
                Descrizione.Text = "Diferença cambial EOP"
                DGADescrizione.Text = "Arredondamento"
                Label1.Text = "Último Número Reg."
                Label10.Text = "Ingressos ingressados " & ChrW(&H200B) & ChrW(&H200B) & "por diferença cambial (F6)"
                Label110.Text = "Data Inicial"
                Label111.Text = "Diferenças não percebidas"
                Label112.Text = "B.Item"
                Label12.Text = "Data de Entrada"
                Label13.Text = "Projeto"
                Label14.Text = "Moeda"
                Label15.Text = "Filial"
                Label16.Text = "Descrição"
                Label2.Text = "Data Final"
                Label21.Text = "Diferenças Câmbio"
                Label27.Text = "Diferenças de câmbio"
                Label3.Text = "Total Diff Câmbios  Selecionado"
                Label4.Text = "Descrição"
                Label5.Text = "Diferenças cambiais"
                Label6.Text = "Fundo Risco cambio"
                Label7.Text = "Total"
                Label8.Text = "Redondeo C/A"
                Label9.Text = "Grave troca Sopravv.Passive"
                Option1.Text = "InforEuro"
                Option4.Text = "Taxa oficial de câmbio"
                TabPage1.Text = "Arredondamentos e pequenas diferenças nas câmbio"
                TabPage2.Text = "Ingresar diferenças cambiais"
            Case "FR"
                Descrizione.Text = "Différence d'échange EOP"
                DGADescrizione.Text = "Arrondi"
                Label1.Text = "Dernière Nombre Reg."
                Label10.Text = "Revenus saisis pour écart de change (F6)"
                Label110.Text = "Date De Début"
                Label111.Text = "Différ. d'échange non réalisées"
                Label112.Text = "B.Article"
                Label12.Text = "Date d'inscription"
                Label13.Text = "Projet"
                Label14.Text = "Devise"
                Label15.Text = "Branche"
                Label16.Text = "Description"
                Label2.Text = "Date de fin"
                Label21.Text = "Différ. d'échange"
                Label27.Text = "Différ. d'échange"
                Label3.Text = "Total Diff de change sélectionnée"
                Label4.Text = "Description"
                Label5.Text = "Diff Changer en Contab"
                Label6.Text = "Financer Risque Diff.Change"
                Label7.Text = "Total"
                Label8.Text = "Arrondi C/A"
                Label9.Text = "Fiche de change Sopravv.Passive"
                Option1.Text = "InforEuro"
                Option4.Text = "Taux de change officiel"
                TabPage1.Text = "Arrondis et petites différences dechange"
                TabPage2.Text = "Entrez les différences d'échange"
            ' Case Else holds the Italian texts and is taken for any language code other than EN,
            ' ES, PO and FR.
            Case Else
                Descrizione.Text = "Differenze cambio Fine esercizio"
                DGADescrizione.Text = "Arrotondamento"
                Label1.Text = "Ultimo Numero Reg."
                Label10.Text = "Sopravv.Attive su cambi Registrate"
                Label110.Text = "Data Inizio"
                Label111.Text = "Diff. Non Realizzate"
                Label112.Text = "B.Item"
                Label12.Text = "Data Registrazione"
                Label13.Text = "Progetto"
                Label14.Text = "Valuta"
                Label15.Text = "Sede"
                Label16.Text = "Descrizione"
                Label2.Text = "Data Fine"
                Label21.Text = "Differenze Cambi"
                Label27.Text = "Differenze Cambio"
                Label3.Text = "Totale Diff Cambi Selezionata"
                Label4.Text = "Descrizione"
                Label5.Text = "Diff Cambi Registrate"
                Label6.Text = "Fondo Acc. Rischio Diff.Cambi"
                Label7.Text = "Totale"
                Label8.Text = "C/P Arrotondamento"
                Label9.Text = "Sopravv.Passive su cambi Registrate"
                Option1.Text = "InforEuro"
                Option4.Text = "BdI-Banca d'Italia"
                TabPage1.Text = "Arrotondamenti e piccole differenze cambi"
                TabPage2.Text = "Registra Differenze cambi"
        End Select
    End Sub
End Class
