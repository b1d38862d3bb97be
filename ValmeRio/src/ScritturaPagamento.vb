' Builds fixed-width text lines for a payment file and reads bank details from the database. Each
' Structure describes one record kind as a run of character-array fields, and the module keeps one
' shared instance of each. A caller fills an instance and then calls AggiungiPagamento with that
' structure's type name. AggiungiPagamento joins the fields in a fixed order into
' ScritturaRiba.Riga, passes the line to GestioneTxt.AggiungiTesto, and warns when the line is not
' 120 characters long. CreaPagamento opens a StreamWriter on the chosen path and stores it in
' ApriDbSede.objStreamWriter. The F_Mio functions read Abi, Cab, ccorrente and IBAN from
' BancheSedi by idconto, the F_Suo functions read the same columns from contatti by idcontatto,
' and every one of them returns 0 or an empty string when nothing is found.
Imports ADODB
''' <summary>
''' Everything here is module-level, so the record instances keep their values between calls. A
''' field set for one line stays in place until a caller overwrites it.
''' </summary>
Module ScritturaPagamento
    ''' <summary>
    ''' Payer record. Its declared widths add up as 1+2+5+5+6+20+6+59+1+1+5+2+1+6 = 120, the length
    ''' AggiungiPagamento checks for. The VBFixedString and MarshalAs attributes only describe
    ''' widths for VB file I/O and interop marshalling; they do not allocate the arrays. The code
    ''' that fills a record must therefore create each array at its declared width.
    ''' </summary>
    Public Structure TPGPGR
        ''' <summary>
        ''' filler1 supplies the first character of the line; AggiungiPagamento starts Riga with it.
        ''' </summary>
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public filler1() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public RRBA() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public RRBB() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public RRBC() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public RRBD() As Char
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Public RRBE() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public RRBF() As Char
        ''' <summary>
        ''' Filler2 spans 59 characters, positions 46 to 104 counting from 1, between RRBF and the
        ''' one-character RRBF1 and RRBF2.
        ''' </summary>
        <VBFixedString(59), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=59)> Public Filler2() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public RRBF1() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public RRBF2() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public RRBH() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public Filler91() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public RRBG() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public Fil3() As Char
    End Structure

    ''' <summary>
    ''' Single shared payer instance read by the TPGPGR case of AggiungiPagamento, declared beside
    ''' TPGPGA, an array of the same structure.
    ''' </summary>
    Public TPGPG As TPGPGR, TPGPGA() As TPGPGR

    ''' <summary>
    ''' Record written by the TPG10R case. The output order comes from the explicit concatenation
    ''' list in AggiungiPagamento, not from the order of these declarations, so a new field must be
    ''' added to that list as well.
    ''' </summary>
    Public Structure TPG10R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public Filler3() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R10A() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R10B() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public R10C() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public R10D() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public R10E() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10F() As Char
        <VBFixedString(13), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=13)> Public R10G() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R10H() As Char 'F Abi Debito
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10I() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10L() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public R10M() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10N() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10O() As Char
        <VBFixedString(12), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Public R10P() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R10V() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R10U() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R10Q() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R10T() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public R10S() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R10R() As Char
    End Structure

    ''' <summary>
    ''' Shared instance for the TPG10R case; it must be filled before AggiungiPagamento("TPG10R") is
    ''' called.
    ''' </summary>
    Public TPG10 As TPG10R, TPG10A() As TPG10R

    ''' <summary>
    ''' Record for the TPG16R case. Unlike most of the other record kinds it has no separate leading
    ''' filler, so R16A takes the first character. Its widths add up as 1+2+7+27+83 = 120.
    ''' </summary>
    Public Structure TPG16R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R16A() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R16B() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R16C() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Public R16E() As Char
        <VBFixedString(83), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=83)> Public R16L() As Char
    End Structure

    Public TPG16 As TPG16R, TPG16A() As TPG16R

    ''' <summary>
    ''' Same widths as TPG16R (1+2+7+27+83 = 120), with the last 83-character field named R17K
    ''' instead of R16L.
    ''' </summary>
    Public Structure TPG17R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R17A() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R17B() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R17C() As Char
        <VBFixedString(27), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> Public R17E() As Char
        <VBFixedString(83), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=83)> Public R17K() As Char
    End Structure

    Public TPG17 As TPG17R, TPG17A() As TPG17R

    ''' <summary>
    ''' Widths 1, 2 and 7, then three 30-character fields, then 16 and 4, giving 1+2+7+90+16+4 =
    ''' 120.
    ''' </summary>
    Public Structure TPG20R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R20A() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R20B() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R20C() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R20D() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R20E() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R20F() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R20G() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R20H() As Char
    End Structure

    Public TPG20 As TPG20R, TPG20A() As TPG20R

    ''' <summary>
    ''' Field for field the same widths as TPG20R, so both yield 120-character lines when each array
    ''' is filled to size.
    ''' </summary>
    Public Structure TPG30R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R30A() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R30B() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R30C() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R30D() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R30E() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R30F() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R30G() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R30H() As Char
    End Structure

    Public TPG30 As TPG30R, TPG30A() As TPG30R

    ''' <summary>
    ''' Widths 1+2+7+30+5+25+50 = 120; the final R40F alone covers positions 71 to 120.
    ''' </summary>
    Public Structure TPG40R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public Filler8() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R40A() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R40B() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R40C() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R40D() As Char
        <VBFixedString(25), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=25)> Public R40E() As Char
        <VBFixedString(50), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Public R40F() As Char
    End Structure

    Public TPG40 As TPG40R, TPG40A() As TPG40R

    ''' <summary>
    ''' Widths 1+2+7+30+30+40+10 = 120; R50E is the widest field at 40 characters, positions 71 to
    ''' 110, and R50F fills 111 to 120.
    ''' </summary>
    Public Structure TPG50R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public filler10() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R50A() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R50B() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R50C() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R50D() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public R50E() As Char
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public R50F() As Char
    End Structure

    Public TPG50 As TPG50R, TPG50A() As TPG50R

    ''' <summary>
    ''' Record for the TPG60R case, ending with the 10-character Filler13; its VBFixedString widths
    ''' add up to 1+2+7+30+30+40+10 = 120.
    ''' </summary>
    Public Structure TPG60R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public Filler12() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R60A() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R60B() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public R60C() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public R60D() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public R60E() As Char
        <VBFixedString(10), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Public Filler13() As Char
    End Structure

    Public TPG60 As TPG60R, TPG60A() As TPG60R

    ''' <summary>
    ''' Widths 1+2+7+15+44+1+30+20 = 120. filler15 and filler20 occupy positions 11 to 69 and must
    ''' still be allocated, because AggiungiPagamento concatenates them like any data field. R70C
    ''' follows at 70, IdBen21 at 71 to 100, and filler21 at 101 to 120.
    ''' </summary>
    Public Structure TPG70R
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public filler14() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R70A() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public R70B() As Char
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public filler15() As Char
        <VBFixedString(44), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=44)> Public filler20() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R70C() As Char
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Public IdBen21() As Char
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Public filler21() As Char
    End Structure

    Public TPG70 As TPG70R, TPG70A() As TPG70R

    ''' <summary>
    ''' References record. Its first seven fields have the same widths as TPGPGR (1, 2, 5, 5, 6, 20,
    ''' 6), so both records line up through position 45. After that it reaches 120 as
    ''' 45+7+15+15+7+24+1+6.
    ''' </summary>
    Public Structure TPGEFR
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public filler16() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public REFA() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public REFB() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public REFC() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public REFD() As Char
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Public REFE() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public filler17() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public REFF() As Char
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public REFG() As Char
        <VBFixedString(15), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=15)> Public REFH() As Char
        <VBFixedString(7), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Public REFI() As Char
        <VBFixedString(24), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=24)> Public filler18() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public REFJ() As Char
        <VBFixedString(6), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Public filler19() As Char
    End Structure

    ''' <summary>
    ''' Shared instance consumed by the TPGEFR case of AggiungiPagamento.
    ''' </summary>
    Public TPGEF As TPGEFR, TPGEFA() As TPGEFR

    ''' <summary>
    ''' Opens the output file; Percorso is passed ByRef but is not changed.
    ''' </summary>
    Public Sub CreaPagamento(ByRef Percorso As String)
        ' A StreamWriter built from a path creates the file or overwrites an existing one and
        ' encodes as UTF-8. A character outside ASCII therefore takes more than one byte, and a
        ' 120-character line can be longer than 120 bytes on disk. The writer is stored in a
        ' shared field rather than returned, and nothing here flushes or closes it.
        ApriDbSede.objStreamWriter = New System.IO.StreamWriter(Percorso)
    End Sub

    Public Sub ModificaPagamento(ByRef Percorso As String)
    End Sub

    ''' <summary>
    ''' Writes one record line. Quale must be the exact type name of one of the structures above; it
    ''' is case-sensitive under the default Option Compare Binary. The matching shared instance must
    ''' already be filled, because the method reads it as it stands.
    ''' </summary>
    Public Sub AggiungiPagamento(ByRef Quale As String)
        ' A name that matches no case writes nothing, but the length check below still runs on
        ' whatever ScritturaRiba.Riga held from the previous call.
        Select Case Quale
            Case "TPGPGR" ' Record Paganti
                With TPGPG
                    ' The first assignment replaces any earlier content of Riga. New String on a
                    ' char array uses the array's real length, and an array left as Nothing gives
                    ' an empty string. An unallocated field therefore shortens the line silently
                    ' rather than failing.
                    ScritturaRiba.Riga = New String(.filler1)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBA)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBB)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBC)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBD)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBE)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBF)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.Filler2)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBF1)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBF2)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBH)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.Filler91)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.RRBG)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.Fil3)

                    ' The line is handed on only after every field has been appended, and no
                    ' separator is added to it here.
                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG10R" ' Record 10 Accrediti
                With TPG10
                    ScritturaRiba.Riga = ""
                    ScritturaRiba.Riga = New String(.Filler3)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10F)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10G)
                    ' R10H sits at position 47, right after the 13-character R10G that ends at 46.
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10H)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10I)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10L)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10M)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10N)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10O)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10P)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10V)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10U)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10Q)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10T)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10S)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R10R)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            ' TPG16R and TPG17R have the same shape: five fields, with the last 83 characters
            ' taken by a single field.
            Case "TPG16R" ' Record 16 Accrediti
                With TPG16
                    ScritturaRiba.Riga = ""
                    ScritturaRiba.Riga = New String(.R16A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R16B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R16C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R16E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R16L)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG17R" ' Record 17 Accrediti
                With TPG17
                    ScritturaRiba.Riga = ""
                    ScritturaRiba.Riga = New String(.R17A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R17B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R17C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R17E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R17K)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG20R" ' Record 20 immediato
                With TPG20
                    ' The TPG20R line opens directly with R20A, so its first character is whatever
                    ' the caller put into that one-character array.
                    ScritturaRiba.Riga = New String(.R20A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20F)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20G)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R20H)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG30R" ' Record 30 immediato
                With TPG30
                    ' Built exactly like the TPG20R line, field for field.
                    ScritturaRiba.Riga = New String(.R30A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30F)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30G)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R30H)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG40R" ' Record 40 immediato
                With TPG40
                    ' Filler8 supplies the first character and must be allocated like the data
                    ' fields.
                    ScritturaRiba.Riga = New String(.Filler8)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R40F)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG50R" ' Record 50 immediato
                With TPG50
                    ScritturaRiba.Riga = New String(.filler10)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R50F)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG60R" ' Record 60 immediato
                With TPG60
                    ' Each array contributes its actual length, not the attribute width, so R60C
                    ' and R60E add exactly as many characters as the caller allocated for them.
                    ScritturaRiba.Riga = New String(.Filler12)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R60A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R60B)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R60C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R60D)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R60E)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.Filler13)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPG70R" ' Record 70 immediato
                With TPG70
                    ScritturaRiba.Riga = New String(.filler14)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R70A)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R70B)
                    ' filler15 and filler20 are appended back to back as the 59 characters from
                    ' position 11 to 69. Leaving either unallocated shifts R70C and IdBen21 to the
                    ' left.
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler15)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler20)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.R70C)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.IdBen21)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler21)

                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

            Case "TPGEFR" ' Record Riferimenti
                With TPGEF
                    ' Same leading layout as the payer record: filler16, REFA through REFE and
                    ' filler17 match filler1, RRBA through RRBE and RRBF in width.
                    ScritturaRiba.Riga = New String(.filler16)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFA)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFB)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFC)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFD)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFE)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler17)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFF)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFG)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFH)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFI)
                    ' filler18 keeps REFJ at position 114; without it, REFJ and filler19 would
                    ' move 24 characters to the left.
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler18)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.REFJ)
                    ScritturaRiba.Riga = ScritturaRiba.Riga & New String(.filler19)
                    GestioneTxt.AggiungiTesto(ScritturaRiba.Riga)
                End With

        End Select

        ' Len counts the characters in the line just built, not encoded bytes.
        Dim l As Double = Len(ScritturaRiba.Riga)

        ' The check is only a warning. It runs after the line has already been handed on, so a
        ' wrong-length line is still written and the call returns normally. MsgBox waits for the
        ' user to dismiss it, so each bad line pauses the run. A line of 118 characters shows 118,
        ' and exactly 120 shows nothing.
        If l < 120 Then
            MsgBox(l)
        End If

        ' Longer lines are reported the same way; a 125-character line shows 125.
        If l > 120 Then
            MsgBox(l)
        End If
    End Sub

    ''' <summary>
    ''' Returns the Abi column of the BancheSedi row whose idconto equals C_banca. It returns 0 when
    ''' IsNt(C_banca) is True, when no row matches, or when the column value fails the IsNt test, so
    ''' 0 also stands for not found.
    ''' </summary>
    Public Function F_MioAbi(ByVal C_banca As Double) As Integer
        Dim Rs As Recordset
        Dim Abi As Integer

        ' Setting an Integer to Nothing gives 0.
        Abi = Nothing

        ' Exit Function returns the function's own default, 0, because F_MioAbi has not been
        ' assigned yet.
        If IsNt(C_banca) = True Then Exit Function

        Rs = New Recordset
        ' The Double id is turned into text by & and placed straight into the WHERE clause, so id
        ' 42 gives "Select * from BancheSedi where idconto = 42". The recordset runs on the
        ' connection cn with a keyset cursor and pessimistic locking.
        Rs.Open("Select * from BancheSedi where idconto = " & C_banca, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the first matching row is read; any further rows with the same idconto are ignored.
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("Abi").Value) = False Then
                ' CInt turns the value into an Integer. A text value such as "03069" becomes 3069
                ' and loses its leading zero, and a tie such as 2.5 rounds to the even 2. Text
                ' that is not numeric throws InvalidCastException.
                Abi = CInt(Rs.Fields("Abi").Value)
            End If
        End If
        ' The recordset is closed and released before the result is returned, so each call costs
        ' exactly one query.
        Rs.Close()
        Rs = Nothing

        F_MioAbi = Abi
    End Function

    ''' <summary>
    ''' Same lookup as F_MioAbi against the same BancheSedi row, returning the Cab column instead.
    ''' Calling F_MioAbi, F_MioCab and F_MioCcorrente for one bank runs three separate queries.
    ''' </summary>
    Public Function F_MioCab(ByVal C_banca As Double) As Integer
        Dim Rs As Recordset
        Dim CAB As Integer
        ' Nothing gives 0, which is also what the early exit returns.
        CAB = Nothing

        If IsNt(C_banca) = True Then Exit Function

        Rs = New Recordset
        Rs.Open("Select * from BancheSedi where idconto = " & C_banca, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("Cab").Value) = False Then
                ' As with Abi, CInt drops leading zeros from a text Cab, so "00123" comes back as
                ' 123, and a caller filling a five-character field must pad it back.
                CAB = CInt(Rs.Fields("Cab").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_MioCab = CAB
    End Function

    ''' <summary>
    ''' Reads the ccorrente column of the same BancheSedi row. The result is an Integer, so the
    ''' stored value must fit in Integer range.
    ''' </summary>
    Public Function F_MioCcorrente(ByVal C_banca As Double) As Integer
        Dim Rs As Recordset
        Dim Conto As Integer
        Conto = Nothing

        If IsNt(C_banca) = True Then Exit Function

        Rs = New Recordset
        Rs.Open("Select * from BancheSedi where idconto = " & C_banca, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("ccorrente").Value) = False Then
                ' CInt throws OverflowException for values above 2,147,483,647, so a twelve-digit
                ' value such as 100000000000 fails here instead of returning. Leading zeros are
                ' lost as with Abi.
                Conto = CInt(Rs.Fields("ccorrente").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_MioCcorrente = Conto
    End Function

    ''' <summary>
    ''' Returns IBAN from the same BancheSedi row as text, or an empty string in each case where the
    ''' Integer lookups return 0.
    ''' </summary>
    Public Function F_MioIBAN(ByVal C_banca As Double) As String
        Dim Rs As Recordset
        Dim Iban As String
        Iban = ""

        ' Unlike the Integer lookups, this one returns explicitly, giving the empty string set
        ' above.
        If IsNt(C_banca) = True Then Return Iban

        Rs = New Recordset
        Rs.Open("Select * from BancheSedi where idconto = " & C_banca, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("IBAN").Value) = False Then
                ' CStr keeps the text as stored, including leading zeros and spaces; nothing here
                ' trims it or pads it to a field width.
                Iban = CStr(Rs.Fields("IBAN").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_MioIBAN = Iban
    End Function

    ''' <summary>
    ''' Same pattern as F_MioAbi, but reads the Abi column from contatti, keyed by idcontatto,
    ''' rather than from BancheSedi. C_Contatto is ByRef but is never changed.
    ''' </summary>
    Public Function F_SuoAbi(ByRef C_Contatto As Double) As Integer
        Dim Rs As Recordset
        Dim Abi As Integer
        Abi = Nothing

        ' Returns 0, the function's default, when IsNt(C_Contatto) is True.
        If IsNt(C_Contatto) = True Then Exit Function

        Rs = New Recordset
        ' Id 7 gives "Select * from contatti where idcontatto = 7"; only the first matching row is
        ' used.
        Rs.Open("Select * from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("Abi").Value) = False Then
                Abi = CInt(Rs.Fields("Abi").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_SuoAbi = Abi
    End Function

    ''' <summary>
    ''' Cab from the contatti row. A missing row, a value that fails IsNt, or an id for which IsNt
    ''' is True all yield 0.
    ''' </summary>
    Public Function F_SuoCab(ByRef C_Contatto As Double) As Integer
        Dim Rs As Recordset
        Dim Cab As Integer
        Cab = Nothing

        If IsNt(C_Contatto) = True Then Exit Function

        Rs = New Recordset
        Rs.Open("Select * from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("Cab").Value) = False Then
                ' CInt drops leading zeros here too, so a text Cab such as "00123" returns 123.
                Cab = CInt(Rs.Fields("Cab").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_SuoCab = Cab
    End Function

    ''' <summary>
    ''' ccorrente from contatti, with the same Integer limits as F_MioCcorrente: values over
    ''' 2,147,483,647 make CInt throw.
    ''' </summary>
    Public Function F_SuoCcorrente(ByRef C_Contatto As Double) As Integer
        Dim Rs As Recordset
        Dim Conto As Integer
        Conto = Nothing

        If IsNt(C_Contatto) = True Then Exit Function

        Rs = New Recordset
        Rs.Open("Select * from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("ccorrente").Value) = False Then
                Conto = CInt(Rs.Fields("ccorrente").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_SuoCcorrente = Conto
    End Function

    ''' <summary>
    ''' IBAN from contatti as stored. It returns an empty string when IsNt(C_Contatto) is True, when
    ''' no row matches, or when the column fails IsNt. Each F_Suo call opens its own recordset, so
    ''' fetching all four values for one contact queries contatti four times.
    ''' </summary>
    Public Function F_SuoIBAN(ByRef C_Contatto As Double) As String
        Dim Rs As Recordset
        Dim Iban As String
        Iban = ""

        If IsNt(C_Contatto) = True Then Return Iban

        Rs = New Recordset
        Rs.Open("Select * from contatti where idcontatto = " & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If IsNt(Rs.Fields("IBAN").Value) = False Then
                Iban = CStr(Rs.Fields("IBAN").Value)
            End If
        End If
        Rs.Close()
        Rs = Nothing

        F_SuoIBAN = Iban
    End Function

End Module
