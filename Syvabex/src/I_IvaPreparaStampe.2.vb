' Builds per-year intra VAT totals into the LiquidazioneIva table for the year typed in the Anno
' box. ElaboraIntraAnnuale groups partitadoppiaIntra rows by year, section, treatment, rate and
' deduction share. It then finds or creates one LiquidazioneIva row per derived Sigla key and
' section, and writes the grouped amounts into it. The form-level Sigla and Mese_Prima fields are
' shared with the rest of the class, as are the rrcd0/rrcd1 recordsets and the cn connection.
Imports ADODB

Partial Friend Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Read here only as the periodo of newly created LiquidazioneIva rows. Nothing in this method
    ''' assigns it, so it has to be set before ElaboraIntraAnnuale runs.
    ''' </summary>
    Private Mese_Prima As Date

    ''' <summary>
    ''' Key of the current LiquidazioneIva row; it is overwritten for every grouped row read in the
    ''' loop.
    ''' </summary>
    Private Sigla As String

    Private Sub ElaboraIntraAnnuale()
        ' The query keeps only rows with intra = 1, the selected year, a non-null SezIva and
        ' TraIva above 1. Ordering by TraIva makes rows that share a treatment arrive together.
        sql = " SELECT "
        sql = sql & vbCrLf & " year([partitadoppiaIntra].[DataTransazione]) AS [anno],"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla as Sigla,"
        sql = sql & vbCrLf & " partitadoppiaIntra.SezIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.TipoIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.TraIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.Aliquota,"
        sql = sql & vbCrLf & " partitadoppiaIntra.QuotaDeduzione,"
        sql = sql & vbCrLf & " Sum(partitadoppiaIntra.ImportoDepositi) AS [SommaDiImportoDepositi], "
        sql = sql & vbCrLf & " Sum(partitadoppiaIntra.ImportoPrelievi) AS [SommaDiImportoPrelievi],"
        sql = sql & vbCrLf & " Sum(partitadoppiaIntra.EuroDepositi) AS [SommaDiEuroDepositi], "
        sql = sql & vbCrLf & " Sum(partitadoppiaIntra.EuroPrelievi) AS [SommaDiEuroPrelievi],"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla, IvaTipoTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Descrizione,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.DetrazioneIva"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " (partitadoppiaIntra "
        sql = sql & vbCrLf & " INNER JOIN IvaTrattamento "
        sql = sql & vbCrLf & " ON partitadoppiaIntra.TraIva = IvaTrattamento.IdAutoNumber) "
        sql = sql & vbCrLf & " INNER JOIN IvaTipoTrattamento "
        sql = sql & vbCrLf & " ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        sql = sql & vbCrLf & " inner join ivasezionale on partitadoppiaIntra.SezIva=ivasezionale.id"
        sql = sql & vbCrLf & " where  intra =1 "
        sql = sql & vbCrLf & " GROUP BY year([partitadoppiaIntra].[DataTransazione]),"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql & vbCrLf & " partitadoppiaIntra.SezIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.TipoIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.TraIva,"
        sql = sql & vbCrLf & " partitadoppiaIntra.Aliquota,"
        sql = sql & vbCrLf & " partitadoppiaIntra.QuotaDeduzione,"
        sql = sql & vbCrLf & " Year([partitadoppiaIntra].[DataTransazione]),"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Descrizione,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.DetrazioneIva"
        ' Val returns 0 for non-numeric text in Anno, so the year filter then compares against 0.
        sql = sql & vbCrLf & " HAVING (((year([partitadoppiaIntra].[DataTransazione]))=" & Val(Me.Anno.Text) & ") AND (Not (partitadoppiaIntra.SezIva) Is Null) AND ((partitadoppiaIntra.TraIva)>1))"
        sql = sql & vbCrLf & " order BY partitadoppiaIntra.TraIva"
        ' A keyset cursor with pessimistic locking lets the rows be walked with EOF/MoveNext while
        ' rrcd1 is opened and updated for each of them.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False
            ' Default key is the treatment Sigla plus the rate. For example, Sigla "ABC" with
            ' Aliquota 22 gives "ABC_22".
            Sigla = rrcd0!Sigla & "_" & rrcd0!Aliquota
            ' The TraIva checks run before the "IVA" prefix test, so the Tipo_IvaPD and Tipo_IvaND
            ' treatments get a P_ or F_ key even when their Sigla starts with IVA. For Tipo_IvaND,
            ' a null QuotaDeduzione chooses F_ and any value chooses P_.
            If rrcd0!TraIva = Tipo_IvaPD() Then
                Sigla = "P_" & rrcd0!Aliquota
            ElseIf rrcd0!TraIva = Tipo_IvaND() Then
                If IsNt(rrcd0!QuotaDeduzione) = True Then
                    Sigla = "F_" & rrcd0!Aliquota
                Else
                    Sigla = "P_" & rrcd0!Aliquota
                End If
            ElseIf Strings.Left(Sigla, 3) = "IVA" Then
                Sigla = "I_" & rrcd0!Aliquota
            End If
            ' Single quotes in the key are doubled so it fits inside the SQL literal. SezIva is
            ' appended unquoted as a number.
            TblInput = " select * from LiquidazioneIva"
            TblInput = TblInput & " where sigla = '" & Replace(Sigla, "'", "''") & "' and SezIva = " & rrcd0!SezIva
            ' Only when IvaTipoTrattamento.Tipo is 7 does the deduction share also take part in
            ' the match, keeping rows that differ only in QuotaDeduzione apart.
            If rrcd0!Tipo = 7 Then
                TblInput = TblInput & " and QuotaDeduzione = " & rrcd0!QuotaDeduzione
            End If
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' No matching row means one is added and its identifying columns are copied from the
            ' grouped row. Otherwise the cursor moves to the first match and that row is updated.
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
                rrcd1!periodo = Mese_Prima
                rrcd1!Sigla = Sigla
                rrcd1!SezIva = rrcd0!SezIva
                rrcd1!TraIva = rrcd0!TraIva
                If IsNt(rrcd0!descrizione) = False Then
                    rrcd1!descrizione = rrcd0!descrizione
                End If
                ' DetrazioneDiretta is only ever set to True in this method, for rate 41 or 74,
                ' and is never reset here.
                If IsNt(rrcd0!Aliquota) = False Then
                    If rrcd0!Aliquota = 41 Or rrcd0!Aliquota = 74 Then
                        DetrazioneDiretta = True
                    End If
                End If
                rrcd1!Aliquota = rrcd0!Aliquota
                rrcd1!QuotaDeduzione = rrcd0!QuotaDeduzione
                rrcd1!AImponibileValuta = 1001
                rrcd1!AImponibileEuro = 0
                rrcd1!AIvaDeducibile = 0
                rrcd1!AIvaNonDeducibile = 0
                rrcd1!VImponibileValuta = 1001
                rrcd1!VImponibileEuro = 0
                rrcd1!VIvaDebito = 0
            Else
                rrcd1.MoveFirst()
            End If
            ' The purchase and sales amount fields are zeroed on both new and existing rows before
            ' the sums are written, so an existing row's earlier amounts are replaced, not added
            ' to. VIvaDebito is not zeroed here, so on an existing row the sales branch adjusts
            ' its stored value.
            rrcd1!AImponibileValuta = 0
            rrcd1!AImponibileEuro = 0
            rrcd1!AIvaDeducibile = 0
            rrcd1!AIvaNonDeducibile = 0
            rrcd1!VImponibileValuta = 0
            rrcd1!VImponibileEuro = 0
            ' Types starting with "A" (including "RA") fill the A* columns. Every other type fills
            ' the V* columns.
            If Strings.Left(rrcd0!tipoiva, 1) = "A" Or rrcd0!tipoiva = "RA" Then
                ' Ordinary treatments add to the taxable base. AImponibileValuta uses
                ' ImportoDepositi minus ImportoPrelievi, and AImponibileEuro uses EuroDepositi
                ' minus EuroPrelievi. With euro deposits 100 and withdrawals 30, AImponibileEuro
                ' becomes 70.
                If rrcd0!TraIva <> Tipo_IvaND() And rrcd0!TraIva <> Tipo_IvaPD() And rrcd0!TraIva <> Tipo_Iva() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!AImponibileValuta = rrcd1.Fields("AImponibileValuta").Value + rrcd0!SommaDiImportoDepositi
                    End If
                    If IsNt(rrcd0!SommaDiImportoPrelievi) = False Then
                        rrcd1!AImponibileValuta = rrcd1.Fields("AImponibileValuta").Value - rrcd0!SommaDiImportoPrelievi
                    End If
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!AImponibileEuro = rrcd1.Fields("AImponibileEuro").Value + rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!AImponibileEuro = rrcd1.Fields("AImponibileEuro").Value - rrcd0!SommaDiEuroPrelievi
                    End If
                ElseIf rrcd0!TraIva = Tipo_Iva() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!AIvaDeducibile = rrcd1.Fields("AIvaDeducibile").Value + rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!AIvaDeducibile = rrcd1!AIvaDeducibile - rrcd0!SommaDiEuroPrelievi
                    End If
                ElseIf rrcd0!TraIva = Tipo_IvaPD() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!AIvaDeducibile = rrcd1.Fields("AIvaDeducibile").Value + rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!AIvaDeducibile = rrcd1!AIvaDeducibile - rrcd0!SommaDiEuroPrelievi
                    End If
                ElseIf rrcd0!TraIva = Tipo_IvaND() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!AIvaNonDeducibile = rrcd1.Fields("AIvaNonDeducibile").Value + rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!AIvaNonDeducibile = rrcd1!AIvaNonDeducibile - rrcd0!SommaDiEuroPrelievi
                    End If
                End If
            Else
                ' On the sales side the sign is reversed and both taxable columns use the euro
                ' sums. With deposits 100 and withdrawals 30, VImponibileEuro becomes 0 − 100 + 30
                ' = −70.
                If rrcd0!TraIva <> Tipo_IvaND() And rrcd0!TraIva <> Tipo_IvaPD() And rrcd0!TraIva <> Tipo_Iva() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!VImponibileValuta = rrcd1.Fields("VImponibileValuta").Value - rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!VImponibileValuta = rrcd1.Fields("VImponibileValuta").Value + rrcd0!SommaDiEuroPrelievi
                    End If
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!VImponibileEuro = rrcd1.Fields("VImponibileEuro").Value - rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!VImponibileEuro = rrcd1.Fields("VImponibileEuro").Value + rrcd0!SommaDiEuroPrelievi
                    End If
                ElseIf rrcd0!TraIva = Tipo_Iva() Then
                    If IsNt(rrcd0!SommaDiEuroDepositi) = False Then
                        rrcd1!VIvaDebito = rrcd1.Fields("VIvaDebito").Value - rrcd0!SommaDiEuroDepositi
                    End If
                    If IsNt(rrcd0!SommaDiEuroPrelievi) = False Then
                        rrcd1!VIvaDebito = rrcd1.Fields("VIvaDebito").Value + rrcd0!SommaDiEuroPrelievi
                    End If
                End If
            End If
            ' rrcd1 is saved and closed on every pass, because an ADO recordset must be closed
            ' before it can be opened again with the next row's query.
            rrcd1.Update()
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop

        ' Runs once after the loop has reached EOF on the grouped rows.
        Close_rrcd()


    End Sub
End Class
