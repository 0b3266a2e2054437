' Stand-in for SQL Server (not available here): speaks as much TDS 7.4 as Mono's SqlClient needs to
' log in and run queries, and runs them on a SQLite database file.
' Uso: SqlSvr.exe <puerto> <archivo.db> <usuario> <password>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Module SqlSvr
    ' Replies go out in packets of this size, the one announced at login.
    Const TAMPAQ As Integer = 4096
    ' SQL_Latin1_General_CP1_CI_AS
    ReadOnly COLACN() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Dim _ArchBD As String
    Dim _Usr As String
    Dim _Psw As String

    Sub Main(ByVal Args() As String)
        _ArchBD = Args(1)
        _Usr = Args(2)
        _Psw = Args(3)
        Dim Lsn As New TcpListener(IPAddress.Loopback, CInt(Args(0)))
        Lsn.Start()
        Console.WriteLine("SqlSvr en 127.0.0.1,{0} con {1}", Args(0), _ArchBD)
        Do
            Dim Clt As TcpClient = Lsn.AcceptTcpClient()
            Dim Hilo As New Thread(Sub() Cnx_Pro(Clt)) With {.IsBackground = True}
            Hilo.Start()
        Loop
    End Sub

    Private Sub Cnx_Pro(ByVal Clt As TcpClient)
        Dim Str As NetworkStream = Clt.GetStream()
        Dim Tipo As Byte
        Dim Msg() As Byte

        Try
            Do
                Msg = Msg_Lee(Str, Tipo)
                If Msg Is Nothing Then Exit Do
                Dim Rsp As New BinaryWriter(New MemoryStream)
                Dim EsOk As Boolean = True
                Select Case Tipo
                    Case &H12
                        PreLogin_Rsp(Rsp)
                    Case &H10
                        EsOk = Login_Pro(Msg, Rsp)
                    Case &H1
                        ' SQL batch: the text follows the ALL_HEADERS block.
                        Dim Pos As Integer = BitConverter.ToInt32(Msg, 0)
                        Qry_Eje(Encoding.Unicode.GetString(Msg, Pos, Msg.Length - Pos), New Dictionary(Of String, Object), Rsp)
                    Case &H3
                        Rpc_Pro(Msg, Rsp)
                    Case &H6
                        Done_Esc(Rsp, &H20, 0)
                End Select
                Msg_Esc(Str, CType(Rsp.BaseStream, MemoryStream).ToArray)
                If Not EsOk Then Exit Do
            Loop
        Catch Ex As IOException
        Finally
            Clt.Close()
        End Try
    End Sub

    ' One message: packets up to the one marked end of message.
    Private Function Msg_Lee(ByVal Str As Stream, ByRef Tipo As Byte) As Byte()
        Dim Msg As New MemoryStream
        Dim Cab(7) As Byte

        Do
            If Not Blq_Lee(Str, Cab) Then Return Nothing
            Tipo = Cab(0)
            Dim Dat(Cab(2) * 256 + Cab(3) - 9) As Byte
            If Not Blq_Lee(Str, Dat) Then Return Nothing
            Msg.Write(Dat, 0, Dat.Length)
        Loop Until (Cab(1) And 1) = 1
        Return Msg.ToArray
    End Function

    Private Function Blq_Lee(ByVal Str As Stream, ByVal Buf() As Byte) As Boolean
        Dim Pos As Integer = 0
        Dim N As Integer

        While Pos < Buf.Length
            N = Str.Read(Buf, Pos, Buf.Length - Pos)
            If N = 0 Then Return False
            Pos += N
        End While
        Return True
    End Function

    ' The reply as tabular result packets.
    Private Sub Msg_Esc(ByVal Str As Stream, ByVal Dat() As Byte)
        Dim Pos As Integer = 0
        Dim Num As Byte = 1

        Do
            Dim Lng As Integer = Math.Min(TAMPAQ - 8, Dat.Length - Pos)
            Dim Paq(Lng + 7) As Byte
            Paq(0) = 4
            Paq(1) = CByte(If(Pos + Lng >= Dat.Length, 1, 0))
            Paq(2) = CByte((Lng + 8) >> 8)
            Paq(3) = CByte((Lng + 8) And 255)
            Paq(6) = Num
            Array.Copy(Dat, Pos, Paq, 8, Lng)
            Str.Write(Paq, 0, Paq.Length)
            Pos += Lng
            Num = CByte((Num + 1) And 255)
        Loop Until Pos >= Dat.Length
    End Sub

    ' No encryption, no instance, no MARS.
    Private Sub PreLogin_Rsp(ByVal W As BinaryWriter)
        W.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                            15, 0, 7, &HD0, 0, 0, 2, 0, 0})
    End Sub

    Private Function Cad_Obt(ByVal Msg() As Byte, ByVal PosIb As Integer) As String
        Return Encoding.Unicode.GetString(Msg, BitConverter.ToUInt16(Msg, PosIb), BitConverter.ToUInt16(Msg, PosIb + 2) * 2)
    End Function

    Private Function Login_Pro(ByVal Msg() As Byte, ByVal W As BinaryWriter) As Boolean
        Dim Usr As String = Cad_Obt(Msg, 40)
        Dim BD As String = Cad_Obt(Msg, 68)
        Dim Psw() As Byte = Encoding.Unicode.GetBytes(Cad_Obt(Msg, 44))

        ' The password comes with each byte's nibbles swapped and XORed with A5.
        For I As Integer = 0 To Psw.Length - 1
            Dim B As Integer = Psw(I) Xor &HA5
            Psw(I) = CByte(((B << 4) Or (B >> 4)) And 255)
        Next
        ' A Windows login (fIntSecurity) has no domain to be checked against here.
        If (Msg(25) And &H80) <> 0 OrElse Usr <> _Usr OrElse Encoding.Unicode.GetString(Psw) <> _Psw Then
            ' Unlike SQL Server, which can take an integrated Windows login, this stub refuses any
            ' login with fIntSecurity set and accepts only the user and password on its command
            ' line.
            Err_Esc(W, 18456, 14, String.Format("Login failed for user '{0}'.", Usr))
            Done_Esc(W, 2, 0)
            Return False
        End If

        ' The database named in the login is echoed back unchecked, while SQL Server refuses a
        ' login to a database it cannot open; every query goes to the one SQLite file.
        Env_Esc(W, 1, BVar(BD), BVar("master"))
        Env_Esc(W, 7, New Byte() {5}.Concat(COLACN).ToArray, New Byte() {0})
        Env_Esc(W, 4, BVar(TAMPAQ.ToString), BVar(TAMPAQ.ToString))
        Dim Ack As New BinaryWriter(New MemoryStream)
        Ack.Write(CByte(1))
        Ack.Write(New Byte() {&H74, 0, 0, 4})
        Ack.Write(BVar("SqlSvr"))
        Ack.Write(New Byte() {15, 0, 7, &HD0})
        Tkn_Esc(W, &HAD, Ack)
        Done_Esc(W, 0, 0)
        Return True
    End Function

    ' sp_executesql: the statement, the declarations, then the values by name.
    Private Sub Rpc_Pro(ByVal Msg() As Byte, ByVal W As BinaryWriter)
        Dim Pos As Integer = BitConverter.ToInt32(Msg, 0)
        Dim Prms As New List(Of KeyValuePair(Of String, Object))

        Try
            Dim LngNom As Integer = BitConverter.ToUInt16(Msg, Pos)
            If LngNom <> &HFFFF OrElse BitConverter.ToUInt16(Msg, Pos + 2) <> 10 Then
                ' SQL Server runs any procedure called by name or id, but this stub serves only
                ' procedure id 10, sp_executesql, and answers anything else with an error.
                Throw New NotSupportedException("Solo se atiende sp_executesql")
            End If
            Pos += 6
            While Pos < Msg.Length
                Dim Nom As String = Encoding.Unicode.GetString(Msg, Pos + 1, Msg(Pos) * 2)
                Pos += 2 + Msg(Pos) * 2
                If Msg(Pos) <> &HE7 AndAlso Msg(Pos) <> &HEF Then
                    ' Parameters of any other type get an error here, while SQL Server takes them
                    ' all.
                    Throw New NotSupportedException(String.Format("Tipo de parámetro {0:X2} no atendido", Msg(Pos)))
                End If
                ' NVARCHAR/NCHAR: type, max length, collation, then the value's length in bytes.
                Dim Lng As Integer = BitConverter.ToUInt16(Msg, Pos + 8)
                Pos += 10
                If Lng = &HFFFF Then
                    Prms.Add(New KeyValuePair(Of String, Object)(Nom, DBNull.Value))
                Else
                    Prms.Add(New KeyValuePair(Of String, Object)(Nom, Encoding.Unicode.GetString(Msg, Pos, Lng)))
                    Pos += Lng
                End If
            End While
        Catch Ex As Exception
            Err_Esc(W, 50000, 16, Ex.Message)
            Done_Esc(W, 2, 0)
            Return
        End Try
        Qry_Eje(CStr(Prms(0).Value), Prms.Skip(2).ToDictionary(Function(P) P.Key, Function(P) P.Value), W)
    End Sub

    Private Sub Qry_Eje(ByVal Qry As String, ByVal Prms As Dictionary(Of String, Object), ByVal W As BinaryWriter)
        Try
            ' Statements run as SQLite reads them, so T-SQL that SQL Server accepts and SQLite
            ' does not fails here.
            Using Cnx As New SqliteConnection("Data Source=" & _ArchBD), Cmd As SqliteCommand = Cnx.CreateCommand
                Cnx.Open()
                Cmd.CommandText = Qry
                For Each P As KeyValuePair(Of String, Object) In Prms
                    Cmd.Parameters.Add(New SqliteParameter(P.Key, P.Value))
                Next
                Using Rdr As SqliteDataReader = Cmd.ExecuteReader
                    Do
                        If Rdr.FieldCount > 0 Then Rst_Esc(Rdr, W)
                    Loop While Rdr.NextResult
                End Using
            End Using
            Done_Esc(W, 0, 0)
        Catch Ex As Exception
            ' Every failure goes out as error 50000, class 16, with the exception's text, not SQL
            ' Server's own number for that error.
            Err_Esc(W, 50000, 16, Ex.Message)
            Done_Esc(W, 2, 0)
        End Try
    End Sub

    ' The TDS type follows the column's declared SQLite type: I integer, D decimal, B bit,
    ' F datetime, anything else S nvarchar.
    Private Function Tipo_Obt(ByVal Dcl As String) As Char
        Dcl = Dcl.ToUpper
        If Dcl.Contains("INT") Then Return "I"c
        If Dcl.Contains("DEC") OrElse Dcl.Contains("NUM") OrElse Dcl.Contains("MONEY") Then Return "D"c
        If Dcl.Contains("BIT") OrElse Dcl.Contains("BOOL") Then Return "B"c
        If Dcl.Contains("DATE") OrElse Dcl.Contains("TIME") Then Return "F"c
        Return "S"c
    End Function

    ' COLMETADATA, a ROW per row, and DONE with the count.
    Private Sub Rst_Esc(ByVal Rdr As SqliteDataReader, ByVal W As BinaryWriter)
        Dim Tps(Rdr.FieldCount - 1) As Char
        Dim Escs(Rdr.FieldCount - 1) As Integer
        Dim Num As Long = 0

        W.Write(CByte(&H81))
        W.Write(CUShort(Rdr.FieldCount))
        For C As Integer = 0 To Rdr.FieldCount - 1
            Dim Dcl As String = Rdr.GetDataTypeName(C)
            Tps(C) = Tipo_Obt(Dcl)
            W.Write(0UI)
            W.Write(CUShort(1))
            Select Case Tps(C)
                Case "I"c
                    ' Every integer column is sent as an 8-byte INTN, a bigint, whatever its
                    ' declared size, while SQL Server keeps int, smallint or tinyint.
                    W.Write(New Byte() {&H26, 8})
                Case "D"c
                    Dim M As Match = Regex.Match(Dcl, "\(\s*\d+\s*,\s*(\d+)\s*\)")
                    Escs(C) = If(M.Success, CInt(M.Groups(1).Value), 0)
                    ' Decimals always go out with precision 38 and the scale from the declared
                    ' type, or 0 when it names none, unlike SQL Server, which sends the column's
                    ' declared precision.
                    W.Write(New Byte() {&H6A, 17, 38, CByte(Escs(C))})
                Case "B"c
                    W.Write(New Byte() {&H68, 1})
                Case "F"c
                    W.Write(New Byte() {&H6F, 8})
                Case Else
                    W.Write(CByte(&HE7))
                    W.Write(CUShort(8000))
                    W.Write(COLACN)
            End Select
            W.Write(BVar(Rdr.GetName(C)))
        Next

        While Rdr.Read
            W.Write(CByte(&HD1))
            For C As Integer = 0 To Rdr.FieldCount - 1
                Vlr_Esc(W, Tps(C), Escs(C), If(Rdr.IsDBNull(C), Nothing, Rdr.GetValue(C)))
            Next
            Num += 1
        End While
        Done_Esc(W, &H11, Num)
    End Sub

    Private Sub Vlr_Esc(ByVal W As BinaryWriter, ByVal Tipo As Char, ByVal Esc As Integer, ByVal Vlr As Object)
        If Vlr Is Nothing Then
            If Tipo = "S"c Then W.Write(&HFFFFUS) Else W.Write(CByte(0))
            Return
        End If
        Select Case Tipo
            Case "I"c
                W.Write(CByte(8))
                W.Write(Convert.ToInt64(Vlr))
            Case "D"c
                ' Sign byte, then the unscaled value as a 128-bit little-endian integer.
                Dim Bits() As Integer = Decimal.GetBits(Decimal.Round(Convert.ToDecimal(Vlr) * CDec(10 ^ Esc)))
                W.Write(CByte(17))
                W.Write(CByte(If(Bits(3) < 0, 0, 1)))
                W.Write(Bits(0))
                W.Write(Bits(1))
                W.Write(Bits(2))
                W.Write(0)
            Case "B"c
                W.Write(CByte(1))
                W.Write(CByte(If(Convert.ToBoolean(Vlr), 1, 0)))
            Case "F"c
                ' Days since 1900-01-01 and three-hundredths of a second since midnight.
                Dim Fch As Date = Fch_Obt(Vlr)
                W.Write(CByte(8))
                W.Write(CInt((Fch.Date - #1/1/1900#).TotalDays))
                W.Write(CUInt(Math.Round(Fch.TimeOfDay.TotalMilliseconds * 0.3)))
            Case Else
                Dim Txt As String = Convert.ToString(Vlr, Globalization.CultureInfo.InvariantCulture)
                ' Text past 4000 characters is cut here, while SQL Server returns it whole.
                Dim Dat() As Byte = Encoding.Unicode.GetBytes(Left(Txt, 4000))
                W.Write(CUShort(Dat.Length))
                W.Write(Dat)
        End Select
    End Sub

    ' Dates are kept as yyyyMMdd, which a DATETIME column stores as a number that compares right
    ' with the queries' 'yyyyMMdd' literals.
    Private Function Fch_Obt(ByVal Vlr As Object) As Date
        If TypeOf Vlr Is Date Then Return CDate(Vlr)
        Return Date.ParseExact(CStr(Vlr), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function BVar(ByVal Txt As String) As Byte()
        Return New Byte() {CByte(Txt.Length)}.Concat(Encoding.Unicode.GetBytes(Txt)).ToArray
    End Function

    Private Sub Tkn_Esc(ByVal W As BinaryWriter, ByVal Tkn As Byte, ByVal Cpo As BinaryWriter)
        Dim Dat() As Byte = CType(Cpo.BaseStream, MemoryStream).ToArray
        W.Write(Tkn)
        W.Write(CUShort(Dat.Length))
        W.Write(Dat)
    End Sub

    Private Sub Env_Esc(ByVal W As BinaryWriter, ByVal Tipo As Byte, ByVal Nvo() As Byte, ByVal Ant() As Byte)
        Dim Cpo As New BinaryWriter(New MemoryStream)
        Cpo.Write(Tipo)
        Cpo.Write(Nvo)
        Cpo.Write(Ant)
        Tkn_Esc(W, &HE3, Cpo)
    End Sub

    Private Sub Err_Esc(ByVal W As BinaryWriter, ByVal Num As Integer, ByVal Cls As Byte, ByVal Txt As String)
        Dim Cpo As New BinaryWriter(New MemoryStream)
        Cpo.Write(Num)
        Cpo.Write(CByte(1))
        Cpo.Write(Cls)
        Cpo.Write(CUShort(Txt.Length))
        Cpo.Write(Encoding.Unicode.GetBytes(Txt))
        Cpo.Write(BVar("SqlSvr"))
        Cpo.Write(BVar(""))
        Cpo.Write(1)
        Tkn_Esc(W, &HAA, Cpo)
    End Sub

    Private Sub Done_Esc(ByVal W As BinaryWriter, ByVal Est As UShort, ByVal Num As Long)
        W.Write(CByte(&HFD))
        W.Write(Est)
        W.Write(CUShort(&HC1))
        W.Write(Num)
    End Sub
End Module
