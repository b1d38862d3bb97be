' Loads one pay slip header, chosen by Id_Busta, into the form's controls and resolves its linked
' ids (contact, offices, currency, project) into display text through CaricaValore lookups. The
' tax and charge boxes are filled in one of two layouts picked by C_Personalizza. A second query
' over the slip's detail rows totals the deposits. Finally every amount box is turned positive, so
' the form shows magnitudes while the direction is carried by Combo1's debit/credit text.
Partial Friend Class GestioneBustePagaLocoCorrezione_14
  Inherits System.Windows.Forms.Form

  Private Sub Visualizza()

    ' Returns without touching any control when IsNt reports Id_Busta as empty.
    If IsNothing.IsNt(Id_Busta) = True Then Exit Sub
    ' The fields below are read straight away, so a row for this slip is expected to exist.
    rrcd1.Open("Select * from bustetesta where idbusta=" & Id_Busta & "", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    C_Contatto = rrcd1!IdContatto
    N_Badge = F_Badge(C_Contatto)
    Id_Badge = C_Contatto

    DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
    TipoAnagrafica = CaricaValore("contatti", "idtipoanagrafica", "idcontatto", C_Contatto)

    If IsNothing.IsNt(C_Contatto) <> True Then
      Variabile_passaggio = C_Contatto
      ' Account ids are refreshed only for a non-empty contact; otherwise C_Conto and c_conto1
      ' keep their earlier values.
      C_Conto = IdContoRiLeggi(Variabile_passaggio)
      c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
    End If
    Combo1.Text = rrcd1!Debito_credito

    databusta.Text = rrcd1!databusta
    If IsDate(rrcd1!datareport.Value) = True Then datareport.Text = rrcd1!datareport

    If IsNothing.IsNt(rrcd1!IdSedeAmm) <> True Then
      C_SedeAmm = rrcd1!IdSedeAmm
    Else
      C_SedeAmm = Sede_Passaggio
    End If
    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    C_SedeCompetenza = rrcd1!IdSede
    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

    C_valuta = rrcd1!IdValuta
    DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_valuta)

    NumeroTransazione.Text = rrcd1!numerotransazione


    Sede_Passaggio = rrcd1!idsedelocale

    IrpefLorda.Text = rrcd1!IrpefLorda
    ' Plain layout shows the gross IRPEF and zeroes all ten charge boxes. The customised layout
    ' zeroes the IRPEF box and folds each withholding into its matching charge box.
    If (C_Personalizza = False) Then
      IrpefLorda.Text = FormatNumber(rrcd1!IrpefLorda, 2)
      Oneri0.Text = "0,00"
      Oneri1.Text = "0,00"
      Oneri2.Text = "0,00"
      Oneri3.Text = "0,00"
      Oneri4.Text = "0,00"

      OneriOng0.Text = "0,00"
      OneriOng1.Text = "0,00"
      OneriOng2.Text = "0,00"
      OneriOng3.Text = "0,00"
      OneriOng4.Text = "0,00"

    Else
      ' From here, any failing statement is skipped. For example, a null field in one sum leaves
      ' that box with its earlier text and the next line still runs.
      On Error Resume Next
      IrpefLorda.Text = "0,00"

      ' Example: Oneri0 = 10 and IrpefLorda = 200 show as 210 with two decimals.
      Oneri0.Text = FormatNumber(rrcd1!Oneri0 + rrcd1!IrpefLorda, 2)
      Oneri1.Text = FormatNumber(rrcd1!Oneri1 + rrcd1!InailDipendente, 2)
      Oneri2.Text = FormatNumber(rrcd1!Oneri2 + rrcd1!InpsDipendente, 2)
      Oneri3.Text = FormatNumber(rrcd1!Oneri3 + rrcd1!AddRegionale, 2)
      Oneri4.Text = FormatNumber(rrcd1!Oneri4 + rrcd1!AddComunale, 2)


      OneriOng0.Text = FormatNumber(rrcd1!OneriOng0, 2)
      OneriOng1.Text = FormatNumber(rrcd1!OneriOng1, 2)
      OneriOng2.Text = FormatNumber(rrcd1!OneriOng2, 2)
      OneriOng3.Text = FormatNumber(rrcd1!OneriOng3, 2)
      OneriOng4.Text = FormatNumber(rrcd1!OneriOng4, 2)
    End If

    Cd_Progetto = rrcd1!idprogetto
    If IsNothing.IsNt(Cd_Progetto) <> True Then
      DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
    End If
    rrcd1.Close()
    sql = "SELECT "
    ' SUM returns NULL when the slip has no detail rows. The check below shows zero in that case.
    sql = sql & vbCrLf & " sum (ImportoDepositi) as eurodepositi"
    sql = sql & vbCrLf & " FROM "
    sql = sql & vbCrLf & " bustedettaglio AS T "
    sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
    rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If rrcd1.EOF = False AndAlso IsDBNull(rrcd1.Fields("eurodepositi").Value) = False Then
      eurodepositi.Text = FormatNumber(rrcd1!eurodepositi, 2)
    Else
      eurodepositi.Text = "0,00"
    End If
    rrcd1.Close()


    ' Each box is parsed back with CDbl and negated when below zero, so -12.5 becomes 12.50.
    ' Acconti is not filled here; only its existing text is normalised.
    On Error Resume Next

    If CDbl(IrpefLorda.Text) < 0 Then
      IrpefLorda.Text = FormatNumber((CDbl(IrpefLorda.Text) + 0) * (-1), 2)
    End If
    If CDbl(eurodepositi.Text) < 0 Then
      eurodepositi.Text = FormatNumber((CDbl(eurodepositi.Text) + 0) * (-1), 2)
    End If

    If CDbl(Oneri0.Text) < 0 Then
      Oneri0.Text = FormatNumber((CDbl(Oneri0.Text) + 0) * (-1), 2)
    End If
    If CDbl(Oneri1.Text) < 0 Then
      Oneri1.Text = FormatNumber((CDbl(Oneri1.Text) + 0) * (-1), 2)
    End If
    If CDbl(Oneri2.Text) < 0 Then
      Oneri2.Text = FormatNumber((CDbl(Oneri2.Text) + 0) * (-1), 2)
    End If
    If CDbl(Oneri3.Text) < 0 Then
      Oneri3.Text = FormatNumber((CDbl(Oneri3.Text) + 0) * (-1), 2)
    End If
    If CDbl(Oneri4.Text) < 0 Then
      Oneri4.Text = FormatNumber((CDbl(Oneri4.Text) + 0) * (-1), 2)
    End If

    If CDbl(OneriOng0.Text) < 0 Then
      OneriOng0.Text = FormatNumber((CDbl(OneriOng0.Text) + 0) * (-1), 2)
    End If
    If CDbl(OneriOng1.Text) < 0 Then
      OneriOng1.Text = FormatNumber((CDbl(OneriOng1.Text) + 0) * (-1), 2)
    End If
    If CDbl(OneriOng2.Text) < 0 Then
      OneriOng2.Text = FormatNumber((CDbl(OneriOng2.Text) + 0) * (-1), 2)
    End If
    If CDbl(OneriOng3.Text) < 0 Then
      OneriOng3.Text = FormatNumber((CDbl(OneriOng3.Text) + 0) * (-1), 2)
    End If
    If CDbl(OneriOng4.Text) < 0 Then
      OneriOng4.Text = FormatNumber((CDbl(OneriOng4.Text) + 0) * (-1), 2)
    End If

    If CDbl(Acconti.Text) < 0 Then
      Acconti.Text = FormatNumber((CDbl(Acconti.Text) + 0) * (-1), 2)
    End If

  End Sub


End Class
