' Saves one personnel row for the current project through an ADODB recordset, and fills the
' account list the save relies on. Salvataggio checks the required selections and dates, writes
' the form values into the personale table (editing the row for Id_Personale or adding one), then
' stores per-contact first and last dates. Errore tells callers whether validation passed.
' CaricaConti fills DCBItem from the project's accounts and reselects C_Conto.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Personale
    Inherits System.Windows.Forms.Form

    Private Sub Salvataggio()

        ' Errore stays -1 when any required value is missing: that control gets focus and the sub
        ' exits without writing.
        Errore = -1

        If IsNt(C_Contatto) Then
            DataCombo3.Focus()
            Exit Sub
        End If

        If IsNt(C_Progetto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_Sede) Then
            ComboSede.Focus()
            Exit Sub
        End If


        If IsNt(C_Valuta) Then
            DCValute.Focus()
            Exit Sub
        End If

        If IsNt(C_contratto) Then
            DataCombo2.Focus()
            Exit Sub
        End If

        If IsNt(DataStart.Text) Then
            DataStart.Focus()
            Exit Sub
        End If

        If IsNt(Anno.Text) Then
            Anno.Focus()
            Exit Sub
        End If

        If IsNt(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(C_Conto) Then
            DCBItem.Focus()
            Exit Sub
        End If

        ' Reached only after every required check has passed.
        Errore = 0

        ' Blank amounts become "0,00", with a comma decimal, so the numeric fields are not sent
        ' empty text.
        If IsNt(Diaria.Text) Then
            Diaria.Text = "0,00"
        End If

        If IsNt(salario.Text) Then
            salario.Text = "0,00"
        End If

        If IsNt(ImportoNetto.Text) Then
            ImportoNetto.Text = "0,00"
        End If

        ' Errors from resetting Importo and from TotAnnuo are ignored.
        On Error Resume Next
        Importo.Text = "0,00"

        TotAnnuo()

        ' C_Progetto is checked again after TotAnnuo; if empty, the save stops silently with
        ' Errore already 0.
        If IsNt(C_Progetto) Then Exit Sub

        On Error GoTo errore_gestito

        ' A known Id_Personale opens that row and adds a new one if it is missing; otherwise the
        ' whole table is opened only to append.
        If Not IsNt(Id_Personale) Then
            rrcd1.Open("Select * from personale where idpersona=" & Id_Personale, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
        Else
            rrcd1.Open("Select * from personale ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        End If

        ' From here on, a failing field assignment or Update stops the save and is reported
        ' by errore_gestito.
        On Error GoTo errore_gestito
        rrcd1("idprogetto").Value = C_Progetto
        rrcd1("idsede").Value = C_Sede

        rrcd1("Tipo1").Value = C_funzione
        rrcd1("cognome").Value = DataCombo3.Text

        rrcd1("IdFunzione").Value = C_funzione

        rrcd1("IdValuta").Value = C_Valuta

        rrcd1("salario").Value = salario.Text

        rrcd1("IdTipoContributo").Value = C_contratto
        rrcd1("idContatto").Value = C_Contatto

        ' The contact type is looked up from the contact id just assigned.
        rrcd1("IDTipoContatto").Value = F_IdTipoAnagrafica(rrcd1("idContatto").Value)

        rrcd1("datacontratto").Value = DataStart.Text

        rrcd1("DataStart").Value = DataStart.Text
        rrcd1("DataFine").Value = DataFine.Text

        rrcd1("Diaria").Value = Diaria.Text

        rrcd1("idconto").Value = C_Conto

        rrcd1("DiariaMax").Value = Diaria.Text
        rrcd1("Giorni").Value = 0

        If Not IsNt(DataStart.Text) And Not IsNt(DataFine.Text) Then
            ' Inclusive day count: 01/01 to 31/01 gives 30 + 1 = 31.
            rrcd1("duratacontratto").Value = DateDiff(DateInterval.Day, CDate(DataStart.Text), CDate(DataFine.Text)) + 1
        End If


        rrcd1("ContrMae").Value = 0

        rrcd1("ImportoNetto").Value = ImportoNetto.Text

        rrcd1("Donazione").Value = 0
        rrcd1("Annullamento").Value = Annullamento.CheckState



        ' The year taken from DataStart is replaced at the following Anno assignment by the typed
        ' year.
        rrcd1("Anno").Value = Year(rrcd1("DataStart").Value)
        ' The rate uses the currency's ISO code, the start date and the project.
        rrcd1("Tasso").Value = F_TassoMedioRendiconto(F_ValutaIso(rrcd1("IdValuta").Value), rrcd1("DataStart").Value, rrcd1("idprogetto").Value)
        rrcd1("Anno").Value = Anno.Text

        ' Controls Mese0 to Mese11 fill fields Mese1 to Mese12, one position higher.
        rrcd1("Mese1").Value = Mese0.Text

        rrcd1("Mese2").Value = Mese1.Text

        rrcd1("Mese3").Value = Mese2.Text

        rrcd1("mese4").Value = Mese3.Text

        rrcd1("Mese5").Value = Mese4.Text

        rrcd1("Mese6").Value = Mese5.Text

        rrcd1("Mese7").Value = Mese6.Text

        rrcd1("Mese8").Value = Mese7.Text

        rrcd1("Mese9").Value = Mese8.Text

        rrcd1("Mese10").Value = Mese9.Text

        rrcd1("Mese11").Value = Mese10.Text

        rrcd1("Mese12").Value = Mese11.Text

        rrcd1("Importo").Value = Importo.Text
        ' The row is committed first so the Min/Max queries below can include its own dates.
        rrcd1.Update()

        ' datafunzione gets the contact's earliest DataStart, and CessateFunzioni its latest
        ' datafine, over all of the contact's personale rows.
        rrcd1("datafunzione").Value _
            = CaricaLikeValore("personale", "Min(DataStart)", "idcontatto", rrcd1("idContatto").Value)

        rrcd1("CessateFunzioni").Value _
           = CaricaLikeValore("personale", "Max(datafine)", "idcontatto", rrcd1("idContatto").Value)

        rrcd1.Update()


        rrcd1.Close()


        Call Close_rrcd()

        On Error Resume Next

        On Error Resume Next
        Call Ridimensiona()
        Exit Sub
' Shows the error and releases the recordset; Errore stays 0.
errore_gestito:

        MsgBox(Err.Description)

        Call Close_rrcd()

    End Sub
    Private Sub CaricaConti()
        ' An empty project becomes 0 so the SQL stays valid.
        If IsNt(C_Progetto) Then C_Progetto = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " FROM conti"
        sql = sql & vbCrLf & " where "
        ' Lists mastro 4 accounts of the project, skips report codes ending in ".0", and sorts
        ' them by code.
        sql = sql & vbCrLf & " not contoreport  like '%.0'"
        sql = sql & vbCrLf & " and idmastro  =" & "4"
        sql = sql & vbCrLf & " and conti.idprogetto=" & C_Progetto
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " IDconto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " nomeconto"
        sql = sql & vbCrLf & " Order by "
        sql = sql & vbCrLf & " contoreport"
        Call CaricaCB(DCBItem, sql, "NomeConto", "idconto")


        On Error Resume Next
        ' Reselects the current account by name; lookup errors are ignored.
        If Not IsNt(C_Conto) Then DCBItem.Text = CaricaValore("Conti", "Nomeconto", "idconto", C_Conto)

    End Sub

End Class
