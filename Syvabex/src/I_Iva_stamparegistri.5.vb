' Sums one invoice's VAT records into per-index working arrays and then writes those sums as
' report rows. Carica_Fattura reads the current rrcd0 record and adds its signed amount to one of
' three arrays. For taxable records the array index is the record's TraIva. For the rest it is an
' ivatrattamento id found by query. Stampa_fatturaMdb turns each filled index into an rrcd1 row,
' starting a new page when the row count runs out, and adds the amounts to the P and T total
' arrays. It then zeroes the working arrays, so they hold only what Carica_Fattura adds before the
' next call.
Partial Class I_Iva_stamparegistri
    Inherits System.Windows.Forms.Form

    Private Sub Carica_Fattura()
        ' Records with TraIva 1 add nothing and leave every array untouched.
        If rrcd0.Fields("TraIva").Value = 1 Then Exit Sub
        'Calcola a che Array  appartiene il record
        'Iva Semplice 1
        If rrcd0.Fields("tipo").Value < 97 Then
            'Lascio solo Imponibile, per leggibilità
            If C_TipoIva = "V" Then
                ' The sign depends on C_TipoIva: under "V" it is prelievi minus depositi,
                ' otherwise the reverse. For example, depositi 100 and prelievi 0 add -100 under
                ' "V" and +100 otherwise. Records sharing a TraIva add up in one slot.
                ImpArray(rrcd0.Fields("TraIva").Value) = ImpArray(rrcd0.Fields("TraIva").Value) + rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            Else
                ImpArray(rrcd0.Fields("TraIva").Value) = ImpArray(rrcd0.Fields("TraIva").Value) + rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value
            End If
            ' This is overwritten, not summed, so the last record with this TraIva sets the rate
            ' printed for that slot.
            AliqArray(rrcd0.Fields("TraIva").Value) = rrcd0.Fields("Aliquota").Value
        Else
            ' Tipo_Iva() and Tipo_IvaPD() share this lookup, which accepts ivatrattamento rows of
            ' tipo 2, 6 or 7.
            If rrcd0.Fields("TraIva").Value = Tipo_Iva() Or rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then
                TblInput = "select idautonumber from ivatrattamento where "
                TblInput = TblInput & " aliquota = ?"
                TblInput = TblInput & " and "
                TblInput = TblInput & " QuotaDetrazione = ?"
                TblInput = TblInput & " and "
                TblInput = TblInput & " (tipo = 2"
                TblInput = TblInput & " or "
                TblInput = TblInput & " tipo = 6"
                TblInput = TblInput & " or "
                TblInput = TblInput & " tipo = 7)"

                On Error Resume Next
                ' Under On Error Resume Next, closing an rrcd2 that is not open does not stop the
                ' method.
                rrcd2.Close()
                Dim cmdIva As New ADODB.Command
                cmdIva.ActiveConnection = cn
                cmdIva.CommandText = TblInput
                ' ADO binds these by position, so they are appended in the order of the two ?
                ' marks. The record's QuotaDeduzione value is compared against the QuotaDetrazione
                ' column.
                cmdIva.Parameters.Append(cmdIva.CreateParameter("aliquota", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , rrcd0.Fields("Aliquota").Value))
                cmdIva.Parameters.Append(cmdIva.CreateParameter("QuotaDetrazione", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , rrcd0.Fields("QuotaDeduzione").Value))
                rrcd2.Open(cmdIva, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' If no rule matches, the invoice number is shown and the record is not added.
                If (rrcd2.EOF) Then
                    MsgBox("Errore in Iva N.Fatt. " & rrcd0.Fields("NumeroFattura").Value)
                    Cursor.Current = Cursors.Default
                    rrcd2.Close()
                    Exit Sub
                End If
                ' Only the first matching row is used. Its IdAutonumber becomes the IvDArray
                ' index, so these slots are ivatrattamento ids, not TraIva values.
                rrcd2.MoveFirst()

                If C_TipoIva = "V" Then
                    IvDArray(rrcd2.Fields("IdAutonumber").Value) = IvDArray(rrcd2.Fields("IdAutonumber").Value) - rrcd0.Fields("eurodepositi").Value + rrcd0.Fields("europrelievi").Value
                Else
                    IvDArray(rrcd2.Fields("IdAutonumber").Value) = IvDArray(rrcd2.Fields("IdAutonumber").Value) + rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value
                End If
                rrcd2.Close()

            End If
            ' This is a separate If, not ElseIf, so a TraIva equal to more than one of these
            ' values runs both lookups. This one accepts tipo 6 or 7 only.
            If rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then
                TblInput = "select idautonumber from ivatrattamento where "
                TblInput = TblInput & " aliquota = ?"
                TblInput = TblInput & " and "
                TblInput = TblInput & " QuotaDetrazione = ?"
                TblInput = TblInput & " and "
                TblInput = TblInput & " ( tipo = 6"
                TblInput = TblInput & " or "
                TblInput = TblInput & " tipo = 7)"

                Dim cmdIvaND As New ADODB.Command
                cmdIvaND.ActiveConnection = cn
                cmdIvaND.CommandText = TblInput
                cmdIvaND.Parameters.Append(cmdIvaND.CreateParameter("aliquota", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , rrcd0.Fields("Aliquota").Value))
                cmdIvaND.Parameters.Append(cmdIvaND.CreateParameter("QuotaDetrazione", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , rrcd0.Fields("QuotaDeduzione").Value))
                rrcd2.Open(cmdIvaND, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If (rrcd2.EOF) Then
                    MsgBox("Errore in Iva N.Fatt. " & rrcd0.Fields("NumeroFattura").Value)
                    Exit Sub
                End If
                rrcd2.MoveFirst()
                If C_TipoIva = "V" Then
                    ' The sign rule is the same as for IvDArray.
                    IvNDArray(rrcd2.Fields("IdAutonumber").Value) = IvNDArray(rrcd2.Fields("IdAutonumber").Value) - rrcd0.Fields("eurodepositi").Value + rrcd0.Fields("europrelievi").Value
                Else
                    IvNDArray(rrcd2.Fields("IdAutonumber").Value) = IvNDArray(rrcd2.Fields("IdAutonumber").Value) + rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value
                End If
                rrcd2.Close()
            End If
        End If
    End Sub

    Private Sub Stampa_fatturaMdb()
        For i = 1 To F
            ' Indexes 1 to F for which IsNt(ImpArray(i)) is True produce no row.
            If Not IsNt(ImpArray(i)) Then
                Col = 3
                If IsNt(MaxArray) Then MaxArray = 7
                With rrcd1
                    'Controlla fine pagina
                    Riga = Riga + 1
                    ' The page holds 60 rows less MaxArray, rounded half up. With MaxArray 7,
                    ' Int(7.5) gives 7, so row 54 first calls Intesta_PaginaMdb.
                    If Riga > 60 - Int(MaxArray + 0.5) Then
                        Intesta_PaginaMdb()
                    End If
                    .AddNew()
                    .Fields("Pagina").Value = Pagina
                    .Fields("Riga").Value = Riga
                    ' Name and PIva are cut to 255 and 250 characters before storing.
                    .Fields("nome").Value = Mid(nome, 1, 255)
                    .Fields("PIva").Value = Microsoft.VisualBasic.Left(PIva, 250)
                    .Fields("DataReg").Value = dataTransazione
                    .Fields("NumeroFattura").Value = NumeroFattura
                    ' When accredito is True, the stored number gets " R" added.
                    If accredito = True Then .Fields("NumeroFattura").Value = NumeroFattura + " R"
                    .Fields("descrizione").Value = DescrizioneArray(i)
                    .Fields("Aliquota").Value = AliqArray(i)
                    ' Amounts are written formatted to two decimals.
                    .Fields("ImponibileEuro").Value = FormatNumber(ImpArray(i), 2)
                    .Fields("ivadeducibile").Value = FormatNumber(IvDArray(i), 2)
                    .Fields("ivanondeducibile").Value = FormatNumber(IvNDArray(i), 2)
                    .Update()
                    '-------------------------
                    'totali
                    '-------------------------
                    PImpArray(i) = PImpArray(i) + ImpArray(i)
                    PIvDArray(i) = PIvDArray(i) + IvDArray(i)
                    PIvNDArray(i) = PIvNDArray(i) + IvNDArray(i)

                    TImpArray(i) = TImpArray(i) + ImpArray(i)
                    TIvDArray(i) = TIvDArray(i) + IvDArray(i)
                    TIvNDArray(i) = TIvNDArray(i) + IvNDArray(i)

                End With
            End If
        Next i

        ' Zeroing lets the next invoice start from nothing. AliqArray and DescrizioneArray keep
        ' their values.
        For L = 1 To F
            ImpArray(L) = 0
            IvDArray(L) = 0
            IvNDArray(L) = 0
        Next L
    End Sub

End Class
