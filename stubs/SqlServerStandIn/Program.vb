' Stands in for SQL Server on this machine: listens on 127.0.0.1:<port> and answers SqlClient with
' the TDS 7.4 protocol (PRELOGIN without encryption, LOGIN7, SQL batches, RPC sp_executesql,
' attention). Each connection runs on its own thread with its own Session (Engine.vb).
' Usage: SqlServerStandIn.exe <port> <datafolder> [--fresh]
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Accepts connections on the loopback address, runs each on a background thread, joins TDS packets
''' into messages, answers each message by its type through a Session, and sends the reply back as
''' packets; --fresh rebuilds the catalogs from SQL files before the server starts listening.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServerStandIn.exe <port> <datafolder> [--fresh]")
            Return 2
        End If
        CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Session.Folder = Path.GetFullPath(args(1))
        Directory.CreateDirectory(Session.Folder)
        If args.Skip(2).Contains("--fresh") AndAlso Not Fresh() Then Return 1
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in on 127.0.0.1:" & args(0) & ", data in " & Session.Folder)
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    ''' <summary>Deletes both catalog files and runs the SQL files of stubs/erp (copied beside the exe).</summary>
    Private Function Fresh() As Boolean
        For Each c In Session.Catalogs
            File.Delete(Session.FileOf(c))
        Next
        Dim dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "erp")
        For Each f In {"erpdata.sql", "erpsystem.sql", "sample.sql"}
            Using s As New Session("ERPDATA", Dns.GetHostName())
                Dim failed = s.Execute(File.ReadAllText(Path.Combine(dir, f)), Nothing).FirstOrDefault(Function(r) r.Err IsNot Nothing)
                If failed IsNot Nothing Then
                    Console.Error.WriteLine(f & ": " & failed.Err)
                    Return False
                End If
            End Using
        Next
        Return True
    End Function

    Private Sub Serve(client As TcpClient)
        Dim ses As Session = Nothing
        Try
            Using client
                client.NoDelay = True
                Dim ns = client.GetStream()
                Do
                    Dim type As Integer
                    Dim data = ReadMessage(ns, type)
                    If data Is Nothing Then Exit Do
                    Dim o As New TdsOut
                    Select Case type
                        Case &H12 : o.PreLoginAnswer()
                        Case &H10
                            Dim login As New TdsIn(data)
                            Dim host = login.StrAt(36), db = login.StrAt(68)
                            Try
                                ' Any login is accepted without checking the user name or
                                ' password, whereas SQL Server authenticates every login.
                                ses = New Session(db, host)
                                o.LoginAnswer(ses.Catalog, login.U32At(8))
                            Catch ex As Exception
                                o.ErrorToken(4060, ex.Message)
                                o.Done(&HFD, 2, 0, 0)
                            End Try
                        Case 1
                            Dim rd As New TdsIn(data)
                            rd.P = rd.U32At(0)
                            o.Results(ses.Execute(rd.Str((data.Length - rd.P) \ 2), Nothing), False)
                        Case 3 : Rpc(New TdsIn(data), ses, o)
                        Case 6 : o.Done(&HFD, &H20, 0, 0)
                        Case Else
                            ' Other request types, such as bulk load or transaction manager
                            ' requests, are refused here, whereas SQL Server handles them.
                            o.ErrorToken(50000, "Request type " & type & " is not supported by the stand-in.")
                            o.Done(&HFD, 2, 0, 0)
                    End Select
                    Send(ns, o.ToArray())
                Loop
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("connection ended: " & ex.Message)
        Finally
            If ses IsNot Nothing Then ses.Dispose()
        End Try
    End Sub

    ''' <summary>RPC: only sp_executesql (statement, declarations, then the parameters).</summary>
    Private Sub Rpc(rd As TdsIn, ses As Session, o As TdsOut)
        rd.P = rd.U32At(0)
        Dim nameLen = rd.U16()
        Dim proc = If(nameLen = &HFFFF, If(rd.U16() = 10, "sp_executesql", "?"), rd.Str(nameLen))
        rd.U16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While rd.P < rd.D.Length
            Dim name = rd.Str(rd.U8())
            rd.U8()
            values.Add(New KeyValuePair(Of String, Object)(name, rd.Value()))
        End While
        If Not proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            ' Only sp_executesql runs here; any other procedure name gets error 2812, whereas SQL
            ' Server would execute a procedure that exists.
            o.ErrorToken(2812, "Could not find stored procedure '" & proc & "'.")
            o.Done(&HFE, 2, 0, 0)
            Return
        End If
        Dim params As New Dictionary(Of String, Object)
        For Each kv In values.Skip(2)
            params(If(kv.Key.StartsWith("@"), "", "@") & kv.Key.ToLowerInvariant()) = kv.Value
        Next
        o.Results(ses.Execute(CStr(values(0).Value), params), True)
    End Sub

    Private Function ReadMessage(ns As Stream, ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim h = ReadExact(ns, 8)
            If h Is Nothing Then Return Nothing
            type = h(0)
            Dim body = ReadExact(ns, (CInt(h(2)) << 8 Or h(3)) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(ns As Stream, n As Integer) As Byte()
        Dim b(n - 1) As Byte, got = 0
        While got < n
            Dim k = ns.Read(b, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        End While
        Return b
    End Function

    ''' <summary>Sends a reply as tabular-result packets of at most 4096 bytes.</summary>
    Private Sub Send(ns As Stream, payload As Byte())
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(4088, payload.Length - pos)
            Dim last = pos + n >= payload.Length
            Dim h As Byte() = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            ns.Write(h, 0, 8)
            ns.Write(payload, pos, n)
            pos += n : id += 1
            If last Then Exit Do
        Loop
        ns.Flush()
    End Sub
End Module
