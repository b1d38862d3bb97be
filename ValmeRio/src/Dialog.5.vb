' Copies translated account labels from the dizionario table into the tables that hold them. There
' is one routine per language column (Portoghese, Spagnolo, Francese), and the logic is otherwise
' identical. Each routine walks every dizionario row through rrcd0, uses NomeTabella to pick
' gruppicoge, conti or tipi_di_conto, and uses the row's id to build a one-row select that it
' edits through rrcd1. Because rrcd0, rrcd1 and cn are shared members, both recordsets must be
' closed and cn open when a routine starts, since ADO will not open a recordset that is already
' open. ProgressBar1 advances one step per dictionary row.
Imports ADODB

Partial Friend Class Dialog
	Inherits System.Windows.Forms.Form

#Region "funzioni"
	''' <summary>
	''' Writes the Portuguese text into the matching target row. Rows whose Portoghese value
	''' IsNothing.IsNt flags are skipped, and rows naming any other table are ignored, but both
	''' still count toward progress.
	''' </summary>
	Private Sub CaricaContiPortoghese()
		Dim i As Double
		Dim pos As Decimal
		i = 0
		pos = 0
		' The keyset cursor allows MoveLast and a RecordCount that covers all rows.
		rrcd0.Open("dizionario", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		If rrcd0.EOF = False Then
			rrcd0.MoveLast()
			' The step per row is Maximum divided by the row count: with Maximum 100 and 8 rows, i
			' is 12.5. On an empty table i stays 0 and the loop body never runs.
			i = ProgressBar1.Maximum / rrcd0.RecordCount
			rrcd0.MoveFirst()
		End If
		Do While rrcd0.EOF = False
			If IsNothing.IsNt(rrcd0.Fields("Portoghese").Value) Then
			Else
				sql = "select"
				sql = sql & vbCrLf & " * from "
				' LCase makes the table name match case-insensitively, and the patterns hold no
				' wildcards, so Like acts as plain equality here.
				If LCase(rrcd0.Fields("NomeTabella").Value) Like "gruppicoge" Then
					sql = sql & vbCrLf & " gruppicoge"
					sql = sql & vbCrLf & " where "
					' The id is concatenated unquoted, so it must be numeric for the select to
					' parse.
					sql = sql & vbCrLf & " idgruppo  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							' Text is cut to 50 characters for dettagli and to 100 for the other
							' targets. When no row has that id, nothing is written.
							.Fields("dettagli").Value = Strings.Left(rrcd0.Fields("Portoghese").Value, 50)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "conti" Then
					sql = sql & vbCrLf & " conti"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " idconto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("nomeconto").Value = Strings.Left(rrcd0.Fields("Portoghese").Value, 100)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "tipi_di_conto" Then
					sql = sql & vbCrLf & " tipi_di_conto"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " IDTipoConto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("tipoconto").Value = Strings.Left(rrcd0.Fields("Portoghese").Value, 100)
							.Update()
						End If
						.Close()
					End With
				End If
			End If
			' The position stops short of Maximum. With 8 rows of 12.5, seven steps reach 87.5,
			' and the eighth step, which would make exactly 100, is not added, so the bar ends at
			' 88 after integer conversion and is never full.
			If pos + i < Me.ProgressBar1.Maximum Then
				pos = pos + i
			End If
			Me.ProgressBar1.Value = pos
			rrcd0.MoveNext()
		Loop
		rrcd0.Close()
		i = 0
		pos = 0
	End Sub
	''' <summary>
	''' Same pass as the Portuguese routine, but reading the Spagnolo column.
	''' </summary>
	Private Sub CaricaContiSpagnolo()
		Dim i As Double
		Dim pos As Decimal
		i = 0
		pos = 0
		rrcd0.Open("dizionario", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		If rrcd0.EOF = False Then
			rrcd0.MoveLast()
			i = ProgressBar1.Maximum / rrcd0.RecordCount
			rrcd0.MoveFirst()
		End If
		Do While rrcd0.EOF = False
			If IsNothing.IsNt(rrcd0.Fields("Spagnolo").Value) Then
			Else
				sql = "select"
				sql = sql & vbCrLf & " * from "
				If LCase(rrcd0.Fields("NomeTabella").Value) Like "gruppicoge" Then
					sql = sql & vbCrLf & " gruppicoge"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " idgruppo  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("dettagli").Value = Strings.Left(rrcd0.Fields("Spagnolo").Value, 50)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "conti" Then
					sql = sql & vbCrLf & " conti"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " idconto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("nomeconto").Value = Strings.Left(rrcd0.Fields("Spagnolo").Value, 100)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "tipi_di_conto" Then
					sql = sql & vbCrLf & " tipi_di_conto"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " IDTipoConto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("tipoconto").Value = Strings.Left(rrcd0.Fields("Spagnolo").Value, 100)
							.Update()
						End If
						.Close()
					End With
				End If
			End If
			If pos + i < Me.ProgressBar1.Maximum Then
				pos = pos + i
			End If
			Me.ProgressBar1.Value = pos
			rrcd0.MoveNext()
		Loop
		rrcd0.Close()
		i = 0
		pos = 0
	End Sub
	''' <summary>
	''' Same pass as the Portuguese routine, but reading the Francese column.
	''' </summary>
	Private Sub CaricaContiFrancese()
		Dim i As Double
		Dim pos As Decimal
		i = 0
		pos = 0
		rrcd0.Open("dizionario", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		If rrcd0.EOF = False Then
			rrcd0.MoveLast()
			i = ProgressBar1.Maximum / rrcd0.RecordCount
			rrcd0.MoveFirst()
		End If
		Do While rrcd0.EOF = False
			If IsNothing.IsNt(rrcd0.Fields("Francese").Value) Then
			Else
				sql = "select"
				sql = sql & vbCrLf & " * from "
				If LCase(rrcd0.Fields("NomeTabella").Value) Like "gruppicoge" Then
					sql = sql & vbCrLf & " gruppicoge"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " idgruppo  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("dettagli").Value = Strings.Left(rrcd0.Fields("Francese").Value, 50)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "conti" Then
					sql = sql & vbCrLf & " conti"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " idconto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("nomeconto").Value = Strings.Left(rrcd0.Fields("Francese").Value, 100)
							.Update()
						End If
						.Close()
					End With
				ElseIf LCase(rrcd0.Fields("NomeTabella").Value) Like "tipi_di_conto" Then
					sql = sql & vbCrLf & " tipi_di_conto"
					sql = sql & vbCrLf & " where "
					sql = sql & vbCrLf & " IDTipoConto  = " & rrcd0.Fields("id").Value
					With rrcd1
						.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If .EOF = False Then
							.Fields("tipoconto").Value = Strings.Left(rrcd0.Fields("Francese").Value, 100)
							.Update()
						End If
						.Close()
					End With
				End If
			End If
			If pos + i < Me.ProgressBar1.Maximum Then
				pos = pos + i
			End If
			Me.ProgressBar1.Value = pos
			rrcd0.MoveNext()
		Loop
		' Closing rrcd0 here lets the next language routine reopen it.
		rrcd0.Close()
		i = 0
		pos = 0
	End Sub
#End Region
End Class
