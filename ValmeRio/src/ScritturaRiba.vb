' Builds a file of fixed-width text records, each 120 characters wide, with one layout per
' structure type. CreaRiba deletes any existing file at the given path and opens the shared writer
' RibaT. After that, each call to Aggiungi takes one of the module-level record variables (TIRB,
' TI14, TI20 and so on), joins its character arrays in declaration order and writes the result.
' Callers fill a record variable first, then call Aggiungi with that structure's type name. The
' record variables and the line buffer Riga are shared module state, so only one record of each
' type can be staged at a time.
Imports System.Runtime.InteropServices

Module ScritturaRiba
    ''' <summary>
    ''' CreaRiba opens this writer and every matching case in Aggiungi writes through it. It is
    ''' Nothing until CreaRiba runs, so calling Aggiungi first with a recognized type name fails at
    ''' Write.
    ''' </summary>
    Public RibaT As System.IO.StreamWriter
    ''' <summary>
    ''' Each matching case in Aggiungi rebuilds this shared line. An unrecognized type name leaves
    ''' the previous record's text here but writes nothing.
    ''' </summary>
    Public Riga As String
    Public Fso1 As System.IO.StreamWriter
    ''' <summary>
    ''' The widths 1+2+5+5+6+20+6+68+1+6 add up to 120. Counting columns from 1, RRBE starts at
    ''' column 20 because 19 characters come before it, and RRBG is the single character at column
    ''' 114. Declaring the structure leaves every array Nothing, and the attributes neither allocate
    ''' nor pad them for Aggiungi, so the caller must fill each array with exactly its declared
    ''' count.
    ''' </summary>
    Public Structure TIRBR
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler1() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim RRBA() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim RRBB() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim RRBC() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim RRBD() As Char
        <VBFixedString(20), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim RRBE() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim RRBF() As Char
        <VBFixedString(68), MarshalAs(UnmanagedType.ByValArray, SizeConst:=68)> Dim Filler2() As Char
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim RRBG() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim Fil3() As Char

    End Structure
    ''' <summary>
    ''' Aggiungi("TIRBR") serializes only this single staging record. It never reads the TIRBA
    ''' array.
    ''' </summary>
    Public TIRB As TIRBR
    Public TIRBA() As TIRBR
    ''' <summary>
    ''' Twenty fields add up to 120. For example, seven fields totalling 33 characters come before
    ''' R14G, so R14G fills columns 34 to 46. The tail order R14T, R14U, R14Q, R14S, R14R is not
    ''' alphabetical, and Aggiungi joins the fields in this same order. A field moved here must move
    ''' there too, or every later column shifts.
    ''' </summary>
    Public Structure TI14R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim Filler3() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R14A() As Char

        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R14B() As Char

        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R14C() As Char


        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R14D() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R14E() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14F() As Char
        <VBFixedString(13), MarshalAs(UnmanagedType.ByValArray, SizeConst:=13)> Dim R14G() As Char
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim R14H() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14I() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14L() As Char
        <VBFixedString(12), MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Dim R14M() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14N() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14O() As Char
        <VBFixedString(12), MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Dim R14P() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R14T() As Char
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim R14U() As Char
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Dim R14Q() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R14S() As Char
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim R14R() As Char

    End Structure
    Public TI14 As TI14R
    Public TI14A() As TI14R
    ''' <summary>
    ''' A 1+2+7 prefix, four 24-character fields (96) and a 14-character filler give 10+96+14=120.
    ''' TI14R, TI30R, TI40R, TI50R, TI51R and TI70R open with the same 1, 2 and 7 widths, so their
    ''' first ten columns line up.
    ''' </summary>
    Public Structure TI20R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler4() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R20A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R20B() As Char
        <VBFixedString(24), MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim R20C1() As Char
        <VBFixedString(24), MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim R20C2() As Char
        <VBFixedString(24), MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim R20C3() As Char
        <VBFixedString(24), MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim R20C4() As Char
        <VBFixedString(14), MarshalAs(UnmanagedType.ByValArray, SizeConst:=14)> Dim filler5() As Char
    End Structure
    Public TI20 As TI20R
    Public TI20A() As TI20R
    ''' <summary>
    ''' The widths are 10 for the shared prefix, then 30+30+16, and a 34-character filler closes the
    ''' record at 120.
    ''' </summary>
    Public Structure TI30R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler6() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R30A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R30B() As Char
        <VBFixedString(30), MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Dim R30C1() As Char
        <VBFixedString(30), MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Dim R30C2() As Char
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Dim R30C3() As Char
        <VBFixedString(34), MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Dim filler7() As Char

    End Structure
    Public TI30 As TI30R
    Public TI30A() As TI30R
    ''' <summary>
    ''' The prefix of 10 plus 30+5+25+30 plus a 20-character filler gives 120. R40D therefore fills
    ''' columns 41 to 45.
    ''' </summary>
    Public Structure TI40R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim Filler8() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R40A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R40B() As Char
        <VBFixedString(30), MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Dim R40C() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim R40D() As Char
        <VBFixedString(25), MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Dim R40E() As Char
        <VBFixedString(30), MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Dim R40F() As Char
        <VBFixedString(20), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim filler9() As Char

    End Structure
    Public TI40 As TI40R
    Public TI40A() As TI40R
    ''' <summary>
    ''' The prefix of 10 plus two 40-character fields reaches column 90. The three fillers of 10, 16
    ''' and 4 characters cover columns 91 to 120, and Aggiungi writes all three, so they must hold
    ''' 30 characters between them.
    ''' </summary>
    Public Structure TI50R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler10() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R50A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R50B() As Char
        <VBFixedString(40), MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Dim R50C1() As Char
        <VBFixedString(40), MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Dim R50C2() As Char
        <VBFixedString(10), MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim Filler51() As Char
        <VBFixedString(16), MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Dim Filler52() As Char
        <VBFixedString(4), MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Dim Filler11() As Char

    End Structure
    Public TI50 As TI50R
    Public TI50A() As TI50R
    ''' <summary>
    ''' The prefix of 10 plus 10+20+15+10+6+9+6 reaches column 86. The 34-character filler13 then
    ''' brings the record to 120.
    ''' </summary>
    Public Structure TI51R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim Filler12() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R51A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R51B() As Char
        <VBFixedString(10), MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim R51C() As Char
        <VBFixedString(20), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim R51D() As Char
        <VBFixedString(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Dim R51E() As Char
        <VBFixedString(10), MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Dim R51F() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R51G() As Char
        <VBFixedString(9), MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Dim R51H() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim R51I() As Char
        <VBFixedString(34), MarshalAs(UnmanagedType.ByValArray, SizeConst:=34)> Dim filler13() As Char
    End Structure
    Public TI51 As TI51R
    Public TI51A() As TI51R
    ''' <summary>
    ''' Only the 10-character prefix has named fields. The 110-character filler15 carries the record
    ''' out to 120.
    ''' </summary>
    Public Structure TI70R
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler14() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim R70A() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim R70B() As Char
        <VBFixedString(110), MarshalAs(UnmanagedType.ByValArray, SizeConst:=110)> Dim filler15() As Char
    End Structure
    Public TI70 As TI70R
    Public TI70A() As TI70R
    ''' <summary>
    ''' The widths add up to 120. The first six widths (1, 2, 5, 5, 6, 20) match TIRBR's, and REFJ
    ''' sits at column 114 followed by a 6-character filler, the same place as TIRBR's RRBG and
    ''' Fil3. The two layouts therefore agree at the start and the end and differ only in columns 40
    ''' to 113.
    ''' </summary>
    Public Structure TIEFR
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim filler16() As Char
        <VBFixedString(2), MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Dim REFA() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim REFB() As Char
        <VBFixedString(5), MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Dim REFC() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim REFD() As Char
        <VBFixedString(20), MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Dim REFE() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim filler17() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim REFF() As Char
        <VBFixedString(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Dim REFG() As Char
        <VBFixedString(15), MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Dim REFH() As Char
        <VBFixedString(7), MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Dim REFI() As Char
        <VBFixedString(24), MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Dim filler18() As Char
        <VBFixedString(1), MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Dim REFJ() As Char
        <VBFixedString(6), MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Dim filler19() As Char
    End Structure
    Public TIEF As TIEFR
    Public TIEFA() As TIEFR

    ''' <summary>
    ''' Dir returns an empty string when no file matches, so Kill runs only when the file already
    ''' exists. Opening with append set to False would also start from an empty file. RibaT stays
    ''' open after this returns, and Aggiungi relies on it, so this must run before any record is
    ''' added. Percorso is passed ByRef but never assigned.
    ''' </summary>
    Public Sub CreaRiba(ByRef Percorso As String)
        'Crea file riba
        If Dir(Percorso) <> "" Then
            Kill(Percorso)
        End If
        ' This StreamWriter writes ASCII, one byte per character, so a 120-character record is
        ' 120 bytes on disk. A character outside ASCII is written as a single replacement byte.
        RibaT = New System.IO.StreamWriter(Percorso, False, System.Text.Encoding.ASCII)
    End Sub
    Public Sub ModificaRiba(ByRef Percorso As String)

    End Sub
    ''' <summary>
    ''' Quale must equal one of the Case labels exactly, such as "TI14R". Any other value matches no
    ''' case and writes nothing, with no error. Each case builds the line only from the staged
    ''' single variable of that type, so a record must be filled before its call and refilled before
    ''' the next one.
    ''' </summary>
    Public Sub Aggiungi(ByRef Quale As String)
        Select Case Quale
            Case "TIRBR"
                ' New String copies each array's characters as they stand. A shorter array
                ' shortens the line and shifts every record written after it, and nothing here
                ' checks or pads the length.
                With TIRB
                    Riga = New String(.filler1)
                    Riga &= New String(.RRBA)
                    Riga &= New String(.RRBB)
                    Riga &= New String(.RRBC)
                    Riga &= New String(.RRBD)
                    Riga &= New String(.RRBE)
                    Riga &= New String(.RRBF)
                    Riga &= New String(.Filler2)
                    Riga &= New String(.RRBG)
                    Riga &= New String(.Fil3)

                End With
                ' Write adds no line terminator, so records run together in the file and their
                ' boundaries are found only by counting 120 characters. StreamWriter buffers, so
                ' the text reaches disk only when the writer is flushed or closed.
                RibaT.Write(Riga)


            ' With every array at full width, the joined fields give a 120-character line, and the
            ' single character of R14R ends it at column 120.
            Case "TI14R"
                With TI14
                    Riga = ""
                    Riga = New String(.Filler3)

                    Riga &= New String(.R14A)

                    Riga &= New String(.R14B)

                    Riga &= New String(.R14C)


                    Riga &= New String(.R14D)
                    Riga &= New String(.R14E)
                    Riga &= New String(.R14F)
                    Riga &= New String(.R14G)
                    Riga &= New String(.R14H)
                    Riga &= New String(.R14I)
                    Riga &= New String(.R14L)
                    Riga &= New String(.R14M)
                    Riga &= New String(.R14N)
                    Riga &= New String(.R14O)
                    Riga &= New String(.R14P)
                    Riga &= New String(.R14T)
                    Riga &= New String(.R14U)
                    Riga &= New String(.R14Q)
                    Riga &= New String(.R14S)
                    Riga &= New String(.R14R)

                End With
                RibaT.Write(Riga)


            ' The four 24-character fields are joined in order C1 to C4 between the 10-character
            ' prefix and the 14-character filler5.
            Case "TI20R"
                With TI20
                    Riga = New String(.filler4)
                    Riga &= New String(.R20A)
                    Riga &= New String(.R20B)
                    Riga &= New String(.R20C1)
                    Riga &= New String(.R20C2)
                    Riga &= New String(.R20C3)
                    Riga &= New String(.R20C4)
                    Riga &= New String(.filler5)

                End With
                RibaT.Write(Riga)


            Case "TI30R"
                With TI30
                    Riga = New String(.filler6)
                    Riga &= New String(.R30A)
                    Riga &= New String(.R30B)
                    Riga &= New String(.R30C1)
                    Riga &= New String(.R30C2)
                    Riga &= New String(.R30C3)
                    Riga &= New String(.filler7)

                End With
                RibaT.Write(Riga)
            Case "TI40R"
                With TI40
                    Riga = New String(.Filler8)
                    Riga &= New String(.R40A)
                    Riga &= New String(.R40B)
                    Riga &= New String(.R40C)
                    Riga &= New String(.R40D)
                    Riga &= New String(.R40E)
                    Riga &= New String(.R40F)
                    Riga &= New String(.filler9)

                End With
                RibaT.Write(Riga)
            Case "TI50R"
                With TI50
                    Riga = New String(.filler10)
                    Riga &= New String(.R50A)
                    Riga &= New String(.R50B)
                    Riga &= New String(.R50C1)
                    Riga &= New String(.R50C2)
                    Riga &= New String(.Filler51)
                    Riga &= New String(.Filler52)
                    Riga &= New String(.Filler11)

                End With
                RibaT.Write(Riga)
            Case "TI51R"
                With TI51
                    Riga = New String(.Filler12)
                    Riga &= New String(.R51A)
                    Riga &= New String(.R51B)
                    Riga &= New String(.R51C)
                    Riga &= New String(.R51D)
                    Riga &= New String(.R51E)
                    Riga &= New String(.R51F)
                    Riga &= New String(.R51G)
                    Riga &= New String(.R51H)
                    Riga &= New String(.R51I)
                    Riga &= New String(.filler13)

                End With
                RibaT.Write(Riga)
            ' The line is the 10-character prefix followed by filler15. Filler15 must therefore
            ' hold 110 characters for this record to reach 120 and keep the next record aligned.
            Case "TI70R"
                With TI70
                    Riga = New String(.filler14)
                    Riga &= New String(.R70A)
                    Riga &= New String(.R70B)
                    Riga &= New String(.filler15)

                End With
                RibaT.Write(Riga)
            ' Fillers sit between named fields here, not only at the end: filler17 falls between
            ' REFE and REFF, and filler18 between REFI and REFJ. Every one of them is written and
            ' must be filled to its width.
            Case "TIEFR"
                With TIEF
                    Riga = New String(.filler16)
                    Riga &= New String(.REFA)
                    Riga &= New String(.REFB)
                    Riga &= New String(.REFC)
                    Riga &= New String(.REFD)
                    Riga &= New String(.REFE)
                    Riga &= New String(.filler17)
                    Riga &= New String(.REFF)
                    Riga &= New String(.REFG)
                    Riga &= New String(.REFH)
                    Riga &= New String(.REFI)
                    Riga &= New String(.filler18)
                    Riga &= New String(.REFJ)
                    Riga &= New String(.filler19)

                End With
                RibaT.Write(Riga)

        End Select
        Dim Lung As Double = Len(Riga)
    End Sub
End Module
