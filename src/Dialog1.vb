''' <summary>
''' Runs a step-by-step wizard that finds a serial radio device on a COM port, reads its channel,
''' and then writes a new channel and baud rate to it. Next and Back change ProcStep and call
''' ShowStep, which lays out each page. ShowStep runs the serial exchanges only when moving forward:
''' PreEstablishLink with EstablishLink on step 3, and SendSettings on step 5. The single
''' SerialPort, sp, is opened by EstablishLink and stays open for SendSettings, so step 5 depends on
''' step 3 having succeeded. Every reply is read by polling loops that end when tmrRsp's Tick sets
''' TimeOut, and that Tick can only fire because the loops call Application.DoEvents.
''' </summary>
Public Class Dialog1
    ''' <summary>
    ''' Shared by every exchange; after a successful EstablishLink it is left open so SendSettings
    ''' can reuse it at the same rate.
    ''' </summary>
    Dim sp As New System.IO.Ports.SerialPort

    ''' <summary>
    ''' Current wizard page; ShowStep handles the values 0 to 5.
    ''' </summary>
    Public ProcStep As Integer
    ''' <summary>
    ''' Set only by tmrRsp_Tick and cleared before each wait; the read loops stop once it becomes
    ''' True.
    ''' </summary>
    Public TimeOut As Boolean

    Public ConnectorType As Integer
    ''' <summary>
    ''' True after Next and False after Back; steps 3 and 5 talk to the device only when it is True,
    ''' so arriving there by Back shows the failure text with no serial traffic.
    ''' </summary>
    Public ForwardStep As Boolean

    ''' <summary>
    ''' Trimmed hex channel text returned by ATCH; item2idx turns it into a combo index.
    ''' </summary>
    Public ChanHex As String
    ''' <summary>
    ''' One-based channel shown to the user, e.g. a reply of "0D" gives index 1 and ChanDec 2.
    ''' </summary>
    Public ChanDec As Integer

#Region "Page Layout Design and Events"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Disabled at once so a second click cannot start while a step's serial work runs;
        ' ShowStep re-enables it as each page needs.
        btnNext.Enabled = False
        ' Any other caption, such as the "Finish" set by step 5, closes the form instead of
        ' advancing.
        If btnNext.Text = "Next >" Or btnNext.Text = "Save" Then

            ProcStep += 1
            ForwardStep = True
            ShowStep(ProcStep)
        Else
            Me.Close()
        End If

    End Sub


    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' ProcStep is never taken below 0.
        btnBack.Enabled = False
        If ProcStep > 0 Then ProcStep -= 1
        ForwardStep = False
        ShowStep(ProcStep)
    End Sub

    ''' <summary>
    ''' End terminates the whole application, so closing this dialog by any route ends the program.
    ''' </summary>
    Private Sub Dialog1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        End
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


#Region "Set Version info"

        lblPeldenor.Text = String.Format("Version {0}.{1:00}.{2:00}.{3:00}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        lblPeldenor.Text &= vbCrLf & "Copyright © 2007-2009" & vbCrLf & "Peldenor Engineering, Inc."
#End Region

        gbOptions.Visible = False
        ' Falls back to the fourth baud entry when the saved rate is not one of the listed items.
        If cboBaud.Items.Contains(My.Settings.BaudRate) Then

            cboBaud.SelectedItem = My.Settings.BaudRate

        Else
            cboBaud.SelectedIndex = 3
        End If

        ' Shown before the port setup and first page so the form appears at once.
        Me.Show()


        ' The framing is 8 data bits, one stop bit, no parity and no flow control; the 9600 baud
        ' set below is replaced by EstablishLink with the chosen rate.
        sp.DataBits = 8

        sp.StopBits = IO.Ports.StopBits.One
        sp.Parity = IO.Ports.Parity.None
        sp.ReadBufferSize = 4096
        sp.RtsEnable = False
        sp.DtrEnable = False

        sp.Handshake = IO.Ports.Handshake.None

        sp.BaudRate = 9600

        ProcStep = 0
        ShowStep(ProcStep)

    End Sub


    Private Sub ShowStep(ByVal ProcStep As Integer)


        Select Case ProcStep

            Case 0
                ' Welcome
                lblTitle.Text = "Welcome to WRS232-USB Configuration Wizard"
                lblDescription.Text = "This program allows you to read or change the configuration of your wireless transmitter / receiver."


                btnBack.Enabled = False
                btnBack.Visible = False
                btnNext.Enabled = True
                btnNext.Visible = True

            Case 1
                ' Connect Device
                gbOptions.Visible = False
                lblTitle.Text = "Connect the device"
                lblDescription.Text = "Connect your wireless receiver model WUSB or transmitter model WRS232 to the PC. The receiver module connects to the USB port. The transmitter module connects to the RS232 port of the PC. " & vbCrLf & vbCrLf & "Please make sure the transmitter module is set to Configuration mode via the slide switch, and is powered using the recommended DC adapter."
                btnBack.Enabled = False
                btnBack.Visible = False
                btnNext.Enabled = True
                btnNext.Visible = True

            Case 2
                ' Select Port and Baud Rates
                FillcboPort()
                gbOptions.Visible = True
                lblTitle.Text = "Select Device parameters"
                lblDescription.Text = "Please select the COM port and Baud rate of the device."

                btnBack.Enabled = False
                btnBack.Visible = False
                btnNext.Enabled = True
                btnNext.Visible = True

            Case 3
                ' Confirm Communication
                gbOptions.Text = "Parameters"
                lblPort.Text = "Com Port:"
                lblBaud.Text = "Baud Rate:"
                gbOptions.Visible = False

                btnBack.Enabled = False
                btnBack.Visible = False
                btnNext.Enabled = False
                btnNext.Visible = False
                lblTitle.Text = "Checking communication"
                lblDescription.Text = ""
                Me.Refresh()
                Dim connected As Boolean
                ' On Back, connected stays False, so the page shows the failure text.
                If ForwardStep Then connected = PreEstablishLink()

                btnBack.Enabled = True


                If connected Then
                    btnNext.Enabled = True
                    btnNext.Visible = True
                    btnBack.Enabled = False
                    btnBack.Visible = False
                    ' item2idx gives a zero-based index, and adding 1 matches the 1 to 12 labels
                    ' used by FillcboChannel.
                    ChanDec = item2idx(ChanHex) + 1
                    lblTitle.Text = "Communication established"
                    lblDescription.Text = "Device communication is established successfully" & vbCrLf & vbCrLf & "Current Device settings:  " & vbCrLf & vbCrLf & sp.PortName & ",  Channel " & ChanDec.ToString & ",  " & sp.BaudRate.ToString & " Baud"
                Else
                    btnNext.Enabled = False
                    btnNext.Visible = False
                    btnBack.Enabled = True
                    btnBack.Visible = True
                    lblTitle.Text = "Communication Failure"
                    lblDescription.Text = "Unable to establish communication. Please press the Back button, and select another COM port and/ or Baud rate."
                End If

            Case 4
                ' Change Parameters
                FillcboChannel()

                gbOptions.Text = "Options"
                lblPort.Text = "Channel:"
                lblBaud.Text = "New Baud Rate:"

                ' The "Save" caption keeps btnNext_Click advancing to step 5.
                btnNext.Text = "Save"

                btnNext.Enabled = True
                btnNext.Visible = True
                btnBack.Enabled = False
                btnBack.Visible = False
                btnCancel.Enabled = True
                btnCancel.Visible = True
                gbOptions.Visible = True
                lblTitle.Text = "Change Parameters"
                lblDescription.Text = "Please select your channel number and / or baud rate. By pressing Exit, parameters will not get updated."

            Case 5
                ' Send Settings
                gbOptions.Visible = False
                btnBack.Enabled = False
                lblTitle.Text = "Send settings to device"
                lblDescription.Text = "Please wait while the device is updated."
                Dim connected As Boolean
                ' SendSettings writes on the port left open by step 3.
                If ForwardStep Then connected = SendSettings()

                btnBack.Enabled = True
                btnBack.Visible = True
                ' With this caption, the next click on btnNext closes the form instead of
                ' advancing.
                btnNext.Text = "Finish"
                btnNext.Visible = False
                If connected Then
                    btnBack.Enabled = False
                    btnBack.Visible = False
                    btnNext.Enabled = True
                    btnNext.Visible = True
                    btnCancel.Enabled = True
                    btnCancel.Visible = True
                    lblContinue.Text = "Click Finish to end."
                    lblTitle.Text = "Parameters updated"
                    lblDescription.Text = "The device parameters are updated successfully."

                Else
                    btnBack.Enabled = False
                    btnBack.Visible = False
                    btnNext.Enabled = False
                    btnNext.Visible = False
                    btnCancel.Enabled = True
                    btnCancel.Visible = True
                    lblTitle.Text = "Parameter update failure"
                    lblDescription.Text = "Unable configure device."

                End If

        End Select

    End Sub

    Private Sub FillcboPort()
        Dim Cnt As Integer

        Cnt = 0
        cboPort.Items.Clear()


        ' Lists the port names the system reports; when there are none, nothing is selected and
        ' EstablishLink fails.
        For Each s As String In My.Computer.Ports.SerialPortNames
            cboPort.Items.Add(s)
            Cnt += 1
        Next s
        ' Does the connected COM port exist


        If Cnt > 0 Then

            ' The port saved by FillcboChannel is preselected when it is still present; otherwise
            ' the first listed port is.
            If cboPort.Items.Contains(My.Settings.ComPort) Then
                cboPort.SelectedItem = My.Settings.ComPort
            Else
                cboPort.SelectedIndex = 0
            End If
        End If

    End Sub


    Private Sub FillcboChannel()

        ' SelectedItem must be read before Clear empties the port list; with no port selected,
        ' this line throws.
        My.Settings.ComPort = cboPort.SelectedItem.ToString()
        My.Settings.Save()

        Dim i As Integer

        cboPort.Items.Clear()

        ' Channel labels 1 to 12 occupy combo indices 0 to 11.
        For i = 1 To 12
            cboPort.Items.Add(i.ToString)

        Next

        ' A channel reply outside hex C to 17 gives an index outside 0 to 11, and the assignment
        ' throws.
        cboPort.SelectedIndex = item2idx(ChanHex)

    End Sub


    Private Function idx2item(ByVal idx As Integer) As String


        ' Inverse of item2idx: index 0 gives "C" and index 11 gives "17"; Hex returns uppercase
        ' digits without padding.
        Return Hex(idx + 12)


    End Function

    Private Function item2idx(ByVal item As String) As Integer


        ' Parses the text as base 16 and subtracts 12, e.g. "0C" gives 0 and "11" gives 5; text
        ' that is not hex throws FormatException.
        Return Convert.ToInt16(item, 16) - 12


    End Function

    Private Function PreEstablishLink() As Boolean

        ' checks each baud rate to find the device
        Dim connect As Boolean
        Dim BaudIndex As Integer
        Dim BaudRate As Integer

        ' The original index is kept so that the lower and higher tries are each one step from the
        ' user's choice, not from each other.
        BaudIndex = cboBaud.SelectedIndex
        BaudRate = cboBaud.SelectedItem

        ' At most three rates are tried: the selected one, one lower and one higher, with a
        ' one-second pause before each retry. The combo keeps whichever rate answered, and
        ' SendSettings later sends that index. If all three fail, the function ends without Return
        ' and yields False.
        connect = EstablishLink(BaudRate)
        If connect Then
            Return True
        Else
            If Not connect Then
                ' try the next lower baud rate
                Threading.Thread.Sleep(1000)
                ' At the first entry there is no lower rate to try, and at the last entry there is
                ' no higher one.
                If BaudIndex > 0 Then
                    cboBaud.SelectedIndex = BaudIndex - 1
                    BaudRate = cboBaud.SelectedItem
                    connect = EstablishLink(BaudRate)
                    If connect Then
                        Return True
                    End If
                End If
            End If

            If Not connect Then
                ' try the next higher baud rate
                Threading.Thread.Sleep(1000)
                If BaudIndex < (cboBaud.Items.Count - 1) Then
                    cboBaud.SelectedIndex = BaudIndex + 1
                    BaudRate = cboBaud.SelectedItem
                    connect = EstablishLink(BaudRate)
                    If connect Then
                        Return True
                    End If
                End If
            End If
        End If
    End Function

    Private Function EstablishLink(ByVal BaudRate As Integer) As Boolean


        Dim connect As Boolean
        Dim rs As String
        connect = True
        rs = ""

        ' Closing first lets PortName and BaudRate be changed between tries.
        If sp.IsOpen Then sp.Close()


        ' With no port selected, or a port that is gone or in use, the check fails like a silent device.
        Try
            sp.PortName = cboPort.SelectedItem


            sp.BaudRate = BaudRate

            sp.Open()
        Catch ex As Exception
            Return False
        End Try
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        lblTestPort.Visible = True
        ' wait for +++OK
        lblDescription.Text = "Checking communication at " & BaudRate.ToString & " Baud."
        ProgressBar1.Value = 25
        sp.Write("+++")
        ' Waits up to 3 seconds for "OK" followed by CR after "+++"; Trim then removes the CR
        ' before the check.
        rs = get_sp_response(3000, "OK" & vbCr).Trim
        If rs.Contains("OK") Then

        Else
            connect = False
        End If

        ProgressBar1.Value = 50
        If connect Then
            ' get the channel
            sp.Write("ATCH" & vbCrLf)
            ' The raw reply is read up to the first CR, so the check below can confirm a complete
            ' line before it is trimmed into ChanHex.
            rs = get_sp_response(1000, vbCr)
            PrintHex(rs)
            If rs.Contains(vbCr) Then
                ChanHex = rs.Trim
                connect = True
            Else
                connect = False
            End If
        End If
        ProgressBar1.Value = 75
        If connect Then
            ' The link counts as working only if all three replies arrive; on success the port is
            ' left open.
            sp.Write("ATCN" & vbCrLf)
            rs = get_sp_response(1000, "OK" & vbCr).Trim
            If rs.Contains("OK") Then
                connect = True
            Else
                connect = False
            End If
        End If
        ProgressBar1.Value = 100
        If connect Then
            EstablishLink = True
        Else
            EstablishLink = False
        End If
        ProgressBar1.Visible = False
        lblTestPort.Visible = False
    End Function

    Private Sub PrintHex(ByVal buf As String)
        Dim hexbuf As String
        hexbuf = ""
        ' Each character becomes two uppercase hex digits and a space, e.g. CR becomes "0D ".
        For z As Integer = 1 To Len(buf)
            hexbuf &= Microsoft.VisualBasic.Right("00" & Hex(Asc(Mid(buf, z, 1))), 2) & " "
        Next z
    End Sub

    ''' <summary>
    ''' Unlike get_sp_response, this reads whole chunks with ReadExisting and returns True once "OK"
    ''' appears anywhere in the accumulated text, or False after 3 seconds.
    ''' </summary>
    Private Function plus_ok() As Boolean
        Dim response As String

        response = ""

        sp.Write("+++")

        tmrRsp.Interval = 3000
        TimeOut = False
        tmrRsp.Enabled = True
        Dim status As Boolean
        status = False
        While Not TimeOut
            Application.DoEvents()
            response &= sp.ReadExisting
            If (InStr(response, "OK") <> 0) Then status = True : Exit While
        End While

        Return status
    End Function

    ''' <summary>
    ''' Returns 1 if "UWREC2" arrives within 3 seconds and 0 otherwise, and stops the timer before
    ''' returning.
    ''' </summary>
    Private Function waitfor_enq() As Integer
        Dim status As Integer
        status = 0
        Dim response As String
        response = ""

        tmrRsp.Interval = 3000
        TimeOut = False
        tmrRsp.Enabled = True


        While Not TimeOut
            response &= sp.ReadExisting
            If (InStr(response, "UWREC2") <> 0) Then status = 1 : Exit While
            Application.DoEvents()
        End While
        tmrRsp.Enabled = False

        Return status
    End Function

    ''' <summary>
    ''' Runs on the UI thread, so it fires only while a waiting loop calls Application.DoEvents.
    ''' </summary>
    Private Sub tmrRsp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRsp.Tick
        TimeOut = True
    End Sub

    Private Function SendSettings() As Boolean

        Dim rs As String
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        Dim connect As Boolean
        connect = True

        rs = ""
        ' The sequence stops at the first command that gets no "OK", and every later command is
        ' skipped.
        sp.Write("+++")
        rs = get_sp_response(3000, "OK" & vbCr).Trim
        If rs.Contains("OK") Then

        Else
            connect = False
        End If

        If connect Then
            ProgressBar1.Value = 40
            ' cboPort now holds channels, so its index is converted back to the device's hex form,
            ' e.g. channel 3 (index 2) sends "ATCH E".
            sp.Write("ATCH " & idx2item(cboPort.SelectedIndex) & vbCr)
            rs = get_sp_response(2000, "OK" & vbCr).Trim
            If Not rs.Contains("OK") Then
                connect = False
            End If
        End If

        If connect Then
            ProgressBar1.Value = 60
            ' The device receives the position in cboBaud rather than the rate itself, e.g. the
            ' fourth entry sends "ATBD 3".
            sp.Write("ATBD " & cboBaud.SelectedIndex.ToString & vbCr)
            rs = get_sp_response(2000, "OK" & vbCr).Trim
            If Not rs.Contains("OK") Then
                connect = False
            End If
        End If

        If connect Then
            ProgressBar1.Value = 80
            ' ATWR comes after both values are set and before ATCN, the last command.
            sp.Write("ATWR" & vbCr)
            rs = get_sp_response(2000, "OK" & vbCr).Trim
            If Not rs.Contains("OK") Then
                connect = False
            End If
        End If

        If connect Then
            ProgressBar1.Value = 100
            sp.Write("ATCN" & vbCr)
            rs = get_sp_response(2000, "OK" & vbCr).Trim
            If Not rs.Contains("OK") Then
                connect = False
            Else
                ' The new rate is stored only after every command has succeeded, so the next run
                ' preselects it.
                My.Settings.BaudRate = cboBaud.SelectedItem.ToString
                My.Settings.Save()
            End If
        End If

        ProgressBar1.Visible = False
        Return connect

    End Function

    Private Function get_sp_response(ByVal wait As Integer, ByVal Token As String) As String
        Dim rchr As Integer
        rchr = 0
        Dim response As String
        response = ""
        Application.DoEvents()
        ' The loop ends either when Token is seen or when the timer ticks after wait milliseconds;
        ' setting TimeOut after Start is harmless because a Tick only runs inside DoEvents.
        tmrRsp.Interval = wait


        tmrRsp.Start()
        TimeOut = False

        While Not TimeOut
            Application.DoEvents()
            ' One character is read per pass, so the UI is pumped between characters.
            If sp.BytesToRead > 0 Then
                rchr = sp.ReadChar()
                Select Case rchr
                    ' LF and CR fall through and are kept, which lets tokens ending in CR match;
                    ' other control codes and values above 255 are dropped.
                    Case 10, 13
                    Case Is < 32
                        Continue While
                    Case Is > 255
                        Continue While
                End Select
                response &= Chr(rchr)
            End If

            ' An empty Token never matches, so such a call waits the full interval. For example,
            ' receiving "O", "K" and CR builds "OK" plus CR and ends the loop at once.
            If response.Contains(Token) And Token <> "" And response.Length > 1 Then
                Exit While
            End If

        End While
        Return response
    End Function


#End Region

End Class
