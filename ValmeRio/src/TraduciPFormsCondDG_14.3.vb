' Relabels the column headers of the DataGrid1 grid on four forms according to the shared language
' code Id_LinguaClient: CambiUICInterroga, CambiUn, CambiUnInterroga and CespitiAmmRegistra. Each
' public Sub handles one form. It passes the form's name to IsLd and returns at once when that
' gives False. Otherwise it picks header texts for "EN", "ES", "PO" or "FR", and falls back to the
' Case Else set for any other code. Nothing is stored here, and each call only overwrites
' HeaderText values, so the Subs can run in any order and as often as needed.
Partial Module TraduciPFormsCondDG_14


    ''' <summary>
    ''' Sets headers of columns 1 to 6 on CambiUICInterroga's grid; column 0 and any column past 6
    ''' keep whatever header they already have. For example, with Id_LinguaClient = "FR" column 3
    ''' reads "Jusqu", while with "DE" the Case Else branch makes it "Sino".
    ''' </summary>
    Public Sub TraduciFormDataGrid_CambiUICInterroga()
        ' Any run-time error from a statement below, such as a column index beyond the grid's
        ' Columns count, is ignored and execution goes on with the next statement. One failed
        ' header therefore leaves the remaining headers still being set, and the caller never
        ' receives an exception from this Sub.
        On Error Resume Next

        Dim j As String
        j = "CambiUICInterroga"
        ' The guard comes before any My.Forms reference. My.Forms creates a form's default
        ' instance on first access, so exiting here means the form is not referenced at all when
        ' IsLd gives False.
        If IsLd(j) = False Then Exit Sub
        ' Matching is on the exact strings listed; any other code, including an empty string,
        ' selects the Case Else headers.
        Select Case Id_LinguaClient
            Case "EN"
                ' Column indexes are zero-based, so Item(1) is the grid's second column.
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(2).HeaderText = "From"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(3).HeaderText = "Until"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(4).HeaderText = "Exch.Rate"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(5).HeaderText = "Doubled"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(6).HeaderText = "Err Dates"
            Case "ES"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(2).HeaderText = "Desde"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(3).HeaderText = "Hasta"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(4).HeaderText = "Tasa cambio"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(5).HeaderText = "Duplo"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(6).HeaderText = "Fecha Err"
            Case "PO"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Moeda"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(3).HeaderText = "Até"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(4).HeaderText = "Taxa câmbio"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(5).HeaderText = "Duplicado"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
            Case "FR"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(1).HeaderText = "Taux Iso"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(3).HeaderText = "Jusqu"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(4).HeaderText = "Taux de change"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(5).HeaderText = "Double"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(6).HeaderText = "Date err"
            ' Fallback set, in Italian; it is also what an unrecognised language code produces, so
            ' it needs texts for all six columns handled above.
            Case Else
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Valuta"
                ' The trailing space in "Da " is part of the displayed header text.
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(2).HeaderText = "Da "
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(3).HeaderText = "Sino"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(4).HeaderText = "Tasso Cambio"
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(5).HeaderText = "Dupl."
                My.Forms.CambiUICInterroga.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
        End Select
    End Sub
    ''' <summary>
    ''' Gives CambiUn's grid the same column layout and texts as the CambiUICInterroga routine, but
    ''' in two passes: columns 5 and 6 first, then columns 1 to 4. Both passes switch on the same
    ''' Id_LinguaClient value and write different columns, so the final headers do not depend on the
    ''' order of the passes.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambiUn()
        On Error Resume Next

        Dim j As String
        j = "cambiUn"
        ' Nothing on CambiUn is changed when IsLd gives False for this name.
        If IsLd(j) = False Then Exit Sub
        ' First pass covers only columns 5 and 6; for example, "PO" gives "Duplicado" and "Data
        ' Err".
        Select Case Id_LinguaClient
            Case "EN"
                ' These two texts match the ones used for columns 5 and 6 on CambiUICInterroga in
                ' every language branch.
                My.Forms.CambiUn.DataGrid1.Columns.Item(5).HeaderText = "Doubled"
                My.Forms.CambiUn.DataGrid1.Columns.Item(6).HeaderText = "Err Dates"
            Case "ES"
                My.Forms.CambiUn.DataGrid1.Columns.Item(5).HeaderText = "Duplo"
                My.Forms.CambiUn.DataGrid1.Columns.Item(6).HeaderText = "Fecha Err"
            Case "PO"
                My.Forms.CambiUn.DataGrid1.Columns.Item(5).HeaderText = "Duplicado"
                My.Forms.CambiUn.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
            Case "FR"
                My.Forms.CambiUn.DataGrid1.Columns.Item(5).HeaderText = "Double"
                My.Forms.CambiUn.DataGrid1.Columns.Item(6).HeaderText = "Date err"
            Case Else
                My.Forms.CambiUn.DataGrid1.Columns.Item(5).HeaderText = "Dupl."
                My.Forms.CambiUn.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
        End Select
        ' Second pass evaluates Id_LinguaClient again; nothing between the two Select blocks
        ' changes it, so both passes take the same language branch.
        Select Case Id_LinguaClient
            Case "EN"
                ' Columns 1 to 4 get the currency, start date, end date and rate headers, matching
                ' CambiUICInterroga for each language.
                My.Forms.CambiUn.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUn.DataGrid1.Columns.Item(2).HeaderText = "From"
                My.Forms.CambiUn.DataGrid1.Columns.Item(3).HeaderText = "Until"
                My.Forms.CambiUn.DataGrid1.Columns.Item(4).HeaderText = "Exch.Rate"
            Case "ES"
                My.Forms.CambiUn.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUn.DataGrid1.Columns.Item(2).HeaderText = "Desde"
                My.Forms.CambiUn.DataGrid1.Columns.Item(3).HeaderText = "Hasta"
                My.Forms.CambiUn.DataGrid1.Columns.Item(4).HeaderText = "Tasa cambio"
            Case "PO"
                My.Forms.CambiUn.DataGrid1.Columns.Item(1).HeaderText = "Iso Moeda"
                My.Forms.CambiUn.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUn.DataGrid1.Columns.Item(3).HeaderText = "Até"
                My.Forms.CambiUn.DataGrid1.Columns.Item(4).HeaderText = "Taxa câmbio"
            Case "FR"
                My.Forms.CambiUn.DataGrid1.Columns.Item(1).HeaderText = "Taux Iso"
                My.Forms.CambiUn.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUn.DataGrid1.Columns.Item(3).HeaderText = "Jusqu"
                My.Forms.CambiUn.DataGrid1.Columns.Item(4).HeaderText = "Taux de change"
            Case Else
                My.Forms.CambiUn.DataGrid1.Columns.Item(1).HeaderText = "Iso Valuta"
                My.Forms.CambiUn.DataGrid1.Columns.Item(2).HeaderText = "Da "
                My.Forms.CambiUn.DataGrid1.Columns.Item(3).HeaderText = "Sino"
                My.Forms.CambiUn.DataGrid1.Columns.Item(4).HeaderText = "Tasso Cambio"
        End Select
    End Sub
    ''' <summary>
    ''' Relabels CambiUnInterroga's grid with the same two-pass scheme and texts as the CambiUn
    ''' routine. Any change of wording for one of the three exchange-rate grids has to be repeated
    ''' in the other two routines to keep their headers identical.
    ''' </summary>
    Public Sub TraduciFormDataGrid_cambiUnInterroga()
        On Error Resume Next

        Dim j As String
        j = "cambiUnInterroga"
        ' When IsLd gives False for this name, the Sub leaves before touching CambiUnInterroga.
        If IsLd(j) = False Then Exit Sub
        ' First pass, columns 5 and 6 only; with "ES" they become "Duplo" and "Fecha Err".
        Select Case Id_LinguaClient
            Case "EN"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(5).HeaderText = "Doubled"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(6).HeaderText = "Err Dates"
            Case "ES"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(5).HeaderText = "Duplo"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(6).HeaderText = "Fecha Err"
            Case "PO"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(5).HeaderText = "Duplicado"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
            Case "FR"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(5).HeaderText = "Double"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(6).HeaderText = "Date err"
            Case Else
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(5).HeaderText = "Dupl."
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(6).HeaderText = "Data Err"
        End Select
        ' Second pass, columns 1 to 4; with an unlisted code such as "DE" column 4 becomes "Tasso
        ' Cambio".
        Select Case Id_LinguaClient
            Case "EN"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(2).HeaderText = "From"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(3).HeaderText = "Until"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(4).HeaderText = "Exch.Rate"
            Case "ES"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Curr"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(2).HeaderText = "Desde"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(3).HeaderText = "Hasta"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(4).HeaderText = "Tasa cambio"
            Case "PO"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Moeda"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(3).HeaderText = "Até"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(4).HeaderText = "Taxa câmbio"
            Case "FR"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(1).HeaderText = "Taux Iso"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(2).HeaderText = "De"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(3).HeaderText = "Jusqu"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(4).HeaderText = "Taux de change"
            Case Else
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(1).HeaderText = "Iso Valuta"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(2).HeaderText = "Da "
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(3).HeaderText = "Sino"
                My.Forms.CambiUnInterroga.DataGrid1.Columns.Item(4).HeaderText = "Tasso Cambio"
        End Select
    End Sub
    ''' <summary>
    ''' Relabels columns 5 to 14 of CespitiAmmRegistra's grid, leaving columns 0 to 4 as they are.
    ''' Every branch writes columns 10 to 14 first and then 5 to 9. Each statement targets a single
    ''' column, so this order has no visible effect. Under On Error Resume Next, a bad index on one
    ''' column does not stop the others from being set.
    ''' </summary>
    Public Sub TraduciFormDataGrid_CespitiAmmRegistra()
        On Error Resume Next

        Dim j As String
        j = "CespitiAmmRegistra"
        ' The guard keeps CespitiAmmRegistra from being referenced when IsLd gives False for this
        ' name.
        If IsLd(j) = False Then Exit Sub
        ' Ten columns are relabelled per language; for example, "EN" gives column 7 "Value" and
        ' column 8 "Value   Euro", and the runs of spaces inside each text are kept exactly as
        ' written.
        Select Case Id_LinguaClient
            Case "EN"
                ' Column 10 is the first header written in every branch, ahead of the yearly rate
                ' and residual columns 11 to 14.
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(10).HeaderText = "Depr.   Fund"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Rate Depr  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Rate Depr  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Rate Depr. €  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Rate Depr. €  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residual Depreciation  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residual Depreciation  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residual Depreciation €  in Year"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residual Depreciation €  in Year"
                ' Columns 5 and 6 hold the ordinary and accelerated rate headers in each language
                ' branch.
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(5).HeaderText = "Rate   Depreciation"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Rate Depreciation  Expedited"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Rate Depreciation  Expedited"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(7).HeaderText = "Value"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(8).HeaderText = "Value   Euro"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(9).HeaderText = "Fund   Shelved"


            ' Spanish set; column 9 here becomes "Fondo   Dejado de lado".
            Case "ES"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(10).HeaderText = "Depreciación   Fondo"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Cita depreciado  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Cita depreciado  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Cita depreciado. €  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Cita depreciado. €  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residual Depreciación  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residual Depreciación  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residual Depreciación €  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residual Depreciación €  en Año"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(5).HeaderText = "Cita   Depreciación"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Cita Depreciación  Acelerada"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Cita Depreciación  Acelerada"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(7).HeaderText = "Valor"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(8).HeaderText = "Valor   Euro"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(9).HeaderText = "Fondo   Dejado de lado"

            ' Portuguese set; column 13 is written here as "Residual   Depreciação no Ano".
            Case "PO"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(10).HeaderText = "Depreciação   Fundo"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Citar Depreciated  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Citar Depreciated  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Citar depreciados. €  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Citar depreciados. €  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residual   Depreciação no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Depreciação residual €  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Depreciação residual €  no Ano"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(5).HeaderText = "Citação   Depreciação"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Citação Depreciação  Expedited"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Citação Depreciação  Expedited"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(7).HeaderText = "Valor"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(8).HeaderText = "Valor   Euro"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(9).HeaderText = "Fundo   Arquivado"
            ' French set; column 12 reads "Citer dépréciées.  € en année", with the euro sign
            ' placed after the double space.
            Case "FR"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(10).HeaderText = "Amortissement   Fonds"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Citer dépréciées dans  Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Citer dépréciées dans  Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Citer dépréciées.  € en année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Citer dépréciées.  € en année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Résiduelle Amortissement  dans Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Résiduelle Amortissement  dans Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Résiduelle Amortissement €  dans Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Résiduelle Amortissement €  dans Année"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(5).HeaderText = "Citer   Amortissement"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Citer amortissement  accéléré"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Citer amortissement  accéléré"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(7).HeaderText = "Valeur"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(8).HeaderText = "Valeur   Euro"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(9).HeaderText = "Fonds   étagère"
            ' Fallback set, in Italian, for any code other than the four listed; column 10 reads
            ' "Fondo Acc.to €" and column 9 "Fondo Acc.to".
            Case Else
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(10).HeaderText = "Fondo Acc.to €"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Quota  Amm.to nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(11).HeaderText = "Quota  Amm.to nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Quota  Amm.to € nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(12).HeaderText = "Quota  Amm.to € nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residuo  Amm.to nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(13).HeaderText = "Residuo  Amm.to nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residuo  Amm.to €   nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(14).HeaderText = "Residuo  Amm.to €   nell'Anno"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(5).HeaderText = "Quota  Amm"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Quota  Amm   Accell.to"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(6).HeaderText = "Quota  Amm   Accell.to"
                ' Columns 7 and 8 carry the value headers, the second marked as the euro amount.
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(7).HeaderText = "Valore"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(8).HeaderText = "Valore Euro"
                My.Forms.CespitiAmmRegistra.DataGrid1.Columns.Item(9).HeaderText = "Fondo Acc.to"
        End Select
    End Sub

End Module
