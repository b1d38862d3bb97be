' Posts one grid row's SaldoGiroconto as a two-line journal entry that moves the amount between
' Id_contoFdoRischiCambioP and Id_contoRischiCambioNReal. Both lines take the one entry number
' from AggiornaProgressivoPrimaNotaserie, the date from ChiusurPerFineEs.DataTransazione and the
' text from DescrizioneGCaFdo. They share rrcd4, N_regI and N_RegF with the other posting routines
' in this module. Each Update writes its line directly, with no connection transaction around the
' pair. P_AggiornaLoco runs last with the entry number.
Partial Module ChiusurPerFineEsModuliReg


    ''' <summary>
    ''' DataGridDiffC is late-bound, so it must expose Rows(C_rig).Cells by column name. rrcd4 must
    ''' be closed on entry, because it is opened here and closed before the normal exit.
    ''' </summary>
    Public Sub Aggiorna_LggGCFdo(DataGridDiffC As Object, C_rig As Integer)

        Dim mImpor As Double
        Dim differenzaC As Double
        Dim TotDifferenzaC As Double
        Dim mNum1 As Double
        mImpor = DataGridDiffC.Rows(C_rig).Cells("SaldoGiroconto").Value


        ' Exits before the recordset opens, so no entry number is taken for an empty balance.
        If IsNt(mImpor) Then Exit Sub


        sql = "select * from PartitaDoppia where idtransazione =0"

        ' A keyset cursor with a pessimistic lock is used so AddNew and Update can append the
        ' lines.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Both lines get this same numerotransazione, which makes them one journal entry.
        AggiornaProgressivoPrimaNotaserie(mNum1)

        ' N_regI is kept only while IsNt holds for it, and N_RegF always takes the latest number,
        ' so the pair spans the entries posted across calls.
        If IsNt(N_regI) Then
            N_regI = mNum1
        End If
        N_RegF = mNum1




        If Not (IsNt(mImpor)) Then

            ' This first line books the balance on Id_contoFdoRischiCambioP with a zero contact,
            ' whatever the grid row holds.
            rrcd4.AddNew()

            rrcd4.Fields("IdValuta").Value = DataGridDiffC.Rows(C_rig).Cells("IdValuta").Value
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = -1
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("idprogettorendiconto").Value = DataGridDiffC.Rows(C_rig).Cells("idprogettorendiconto").Value

            Dim Idsedeloco1 As Double
            Idsedeloco1 = DataGridDiffC.Rows(C_rig).Cells("idprogettorendiconto").Value
            ' Above this threshold the competence site comes from Sede_progetto, and otherwise
            ' from the grid's idsedecompetenza.
            If Idsedeloco1 > 10000001 Then

                rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(Idsedeloco1)
            Else
                rrcd4.Fields("idsedecompetenza").Value = DataGridDiffC.Rows(C_rig).Cells("idsedecompetenza").Value

            End If


            ' The administrative site copies the competence site just set, not the grid's
            ' idsedeamm.
            rrcd4.Fields("idsedeamm").Value = rrcd4.Fields("idsedecompetenza").Value
            rrcd4.Fields("idconto").Value = Id_contoFdoRischiCambioP

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

            rrcd4.Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text

            rrcd4.Fields("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("numerotransazione").Value = mNum1

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("Description").Value = ChiusurPerFineEs.DescrizioneGCaFdo.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            ' The side is the opposite of the balance's sign. For example, mImpor = 200 withdraws
            ' 200 here. mImpor = -200 deposits 200 here.
            If mImpor > 0 Then
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = mImpor
            Else
                rrcd4.Fields("eurodepositi").Value = mImpor * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            rrcd4.Update()

        End If

        ' The second line is written whether or not the first was. AddNew starts an empty record,
        ' so every field is set again.
        rrcd4.AddNew()
        rrcd4.Fields("IdValuta").Value = DataGridDiffC.Rows(C_rig).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0


        rrcd4.Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text

        rrcd4.Fields("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = mNum1

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("Description").Value = ChiusurPerFineEs.DescrizioneGCaFdo.Text

        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("idconto").Value = Id_contoRischiCambioNReal

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogettorendiconto").Value = DataGridDiffC.Rows(C_rig).Cells("idprogettorendiconto").Value


        ' differenzaC holds the row's idprogettorendiconto and picks the competence site by the
        ' same threshold as the first line.
        differenzaC = DataGridDiffC.Rows(C_rig).Cells("idprogettorendiconto").Value
        If differenzaC > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(differenzaC)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGridDiffC.Rows(C_rig).Cells("idsedecompetenza").Value

        End If
        rrcd4.Fields("idsedeamm").Value = rrcd4.Fields("idsedecompetenza").Value
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' This reads the same cell as mImpor but posts it on the opposite side. With 200, the
        ' first line withdraws 200 and this one deposits 200 on Id_contoRischiCambioNReal, so the
        ' entry balances.
        TotDifferenzaC = DataGridDiffC.Rows(C_rig).Cells("SaldoGiroconto").Value

        If TotDifferenzaC > 0 Then
            rrcd4.Fields("eurodepositi").Value = TotDifferenzaC
            rrcd4.Fields("europrelievi").Value = 0
        Else
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = TotDifferenzaC * -1

        End If

        rrcd4.Update()

        rrcd4.Close()

        ' Runs after both lines are updated and the recordset is closed.
        P_AggiornaLoco(mNum1, Id_SedeGlobale)

    End Sub

End Module
