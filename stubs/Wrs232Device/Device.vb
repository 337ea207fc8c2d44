' A stand-in for the WRS232 transmitter / WUSB receiver, which can't be had here; it is not the
' device's firmware. It makes a virtual serial port, a pseudo-terminal whose slave side is linked
' at the path given, and answers there the AT commands that the wizard sends, at one baud rate.
'
' Usage: mono Wrs232Device.exe PORT-PATH STATE-FILE   (for example /dev/ttyUSB0 device.state)
' The state file holds the channel code and the baud rate's position, as ATWR stores them.
Module Device

    ' The rates by the position that ATBD takes, and the termios speed codes (B1200 ...) for them.
    ReadOnly Rates As Integer() = {1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200, 230400}
    ReadOnly SpeedCodes As UInteger() = {9, 11, 12, 13, 14, 15, &H1001, &H1002, &H1003}

    Const O_RDWR As Integer = 2, O_NOCTTY As Integer = &H100

    <DllImport("libc", SetLastError:=True)> Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Function read(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Function write(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Function tcgetattr(fd As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Function cfgetospeed(termios As Byte()) As UInteger
    End Function
    <DllImport("libc", SetLastError:=True)> Function symlink(target As String, linkPath As String) As Integer
    End Function
    <DllImport("libc")> Function unlink(path As String) As Integer
    End Function

    Dim statePath As String
    Dim channel As String = "C"
    Dim baudPos As Integer = 3
    Dim pendingPos As Integer
    Dim commandMode As Boolean

    Sub Main(args As String())
        Dim link = args(0)
        statePath = args(1)
        If File.Exists(statePath) Then
            Dim saved = File.ReadAllText(statePath).Split()
            channel = saved(0)
            baudPos = CInt(saved(1))
        End If
        pendingPos = baudPos

        Dim master = posix_openpt(O_RDWR Or O_NOCTTY)
        If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then Fail("no pseudo-terminal")
        Dim slavePath = Marshal.PtrToStringAnsi(ptsname(master))
        ' The slave stays open here, so the master never reads EIO while the wizard has the port closed.
        If open(slavePath, O_RDWR Or O_NOCTTY) < 0 Then Fail("cannot open " & slavePath)
        unlink(link)
        If symlink(slavePath, link) <> 0 Then Fail("cannot link " & link)
        Console.WriteLine("Device stand-in on {0} ({1}): channel code {2}, {3} baud", link, slavePath, channel, Rates(baudPos))

        Dim buffer(255) As Byte, termios(255) As Byte
        Dim received As New StringBuilder
        Do
            Dim count = read(master, buffer, New IntPtr(buffer.Length)).ToInt32()
            If count <= 0 Then Fail("read failed")
            ' tcgetattr on the master gives the slave's settings: the line speed the wizard set.
            If tcgetattr(master, termios) <> 0 OrElse cfgetospeed(termios) <> SpeedCodes(baudPos) Then
                received.Clear()    ' at another rate the bytes are noise
                Continue Do
            End If
            received.Append(Encoding.ASCII.GetString(buffer, 0, count))

            If received.ToString().EndsWith("+++") Then
                commandMode = True
                received.Clear()
                Reply(master, "OK")
            ElseIf Not commandMode Then
                received.Remove(0, Math.Max(0, received.Length - 2))   ' keep what may begin a "+++"
            End If

            Dim lineEnd = received.ToString().IndexOf(vbCr)
            While commandMode AndAlso lineEnd >= 0
                Dim command = received.ToString(0, lineEnd).Replace(vbLf, "").Trim()
                received.Remove(0, lineEnd + 1)
                If command <> "" Then
                    Reply(master, Answer(command))
                    ' A new rate takes effect once ATCN has been answered.
                    If Not commandMode Then baudPos = pendingPos
                End If
                lineEnd = received.ToString().IndexOf(vbCr)
            End While
        Loop
    End Sub

    Function Answer(command As String) As String
        Dim parts = command.Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
        Dim value As Integer
        Select Case parts(0).ToUpperInvariant()
            Case "ATCH"
                If parts.Length = 1 Then Return channel
                If Integer.TryParse(parts(1), Globalization.NumberStyles.HexNumber, Nothing, value) AndAlso value >= &HC AndAlso value <= &H17 Then
                    channel = Hex(value)
                    Return "OK"
                End If
            Case "ATBD"
                If parts.Length = 2 AndAlso Integer.TryParse(parts(1), value) AndAlso value >= 0 AndAlso value < Rates.Length Then
                    pendingPos = value
                    Return "OK"
                End If
            Case "ATWR"
                If parts.Length = 1 Then
                    File.WriteAllText(statePath, channel & " " & pendingPos)
                    Return "OK"
                End If
            Case "ATCN"
                If parts.Length = 1 Then
                    commandMode = False
                    Return "OK"
                End If
        End Select
        Return "ERROR"
    End Function

    Sub Reply(fd As Integer, text As String)
        Dim bytes = Encoding.ASCII.GetBytes(text & vbCr)
        write(fd, bytes, New IntPtr(bytes.Length))
    End Sub

    Sub Fail(message As String)
        Console.Error.WriteLine("Device stand-in: {0} (errno {1})", message, Marshal.GetLastWin32Error())
        Environment.Exit(1)
    End Sub
End Module
