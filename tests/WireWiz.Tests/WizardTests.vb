<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Dialog1 as a user does, through its buttons and lists. The wizard is never closed:
''' its FormClosing calls End, which would end the test run.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' The default settings object is shared by every test and the wizard, so each test sets
    ''' ComPort and BaudRate itself before opening pages, and values a test saves carry into later
    ''' tests.
    ''' </summary>
    Private ReadOnly settings As Global.WireWiz.My.MySettings = Global.WireWiz.My.MySettings.Default

    Private Shared Function Start() As Global.WireWiz.Dialog1
        Dim wizard As New Global.WireWiz.Dialog1()
        wizard.Show()
        Return wizard
    End Function

    ''' <summary>Welcome, then Next to the connect page and Next to the parameters page.</summary>
    Private Function OpenParameters() As Global.WireWiz.Dialog1
        Dim wizard = Start()
        wizard.btnNext.PerformClick()
        wizard.btnNext.PerformClick()
        Return wizard
    End Function

    Private Function Check(rate As String) As Global.WireWiz.Dialog1
        settings.ComPort = DeviceStandIn.Port
        Dim wizard = OpenParameters()
        wizard.cboBaud.SelectedItem = rate
        wizard.btnNext.PerformClick()
        Return wizard
    End Function

    <Fact>
    Public Sub StartShowsWelcomePageWithVersion()
        Dim wizard = Start()
        Assert.Equal("Welcome to WRS232-USB Configuration Wizard", wizard.lblTitle.Text)
        Assert.StartsWith("Version 1.00.00.00" & vbCrLf & "Copyright", wizard.lblPeldenor.Text)
        Assert.True(wizard.btnNext.Visible)
    End Sub

    <Fact>
    Public Sub SavedRateOutsideTheListFallsBackTo9600()
        ' The test expects 14400 to be missing from the wizard's rate list, so the page falls back
        ' to 9600.
        settings.BaudRate = "14400"
        Dim wizard = OpenParameters()
        Assert.Equal("Select Device parameters", wizard.lblTitle.Text)
        Assert.Equal("9600", wizard.cboBaud.SelectedItem)
    End Sub

    <Fact>
    Public Sub ParametersPageListsTheDevicePortAndPreselectsTheSavedOne()
        Using New DeviceStandIn("C 3")
            settings.ComPort = DeviceStandIn.Port
            settings.BaudRate = "19200"
            Dim wizard = OpenParameters()
            Assert.Contains(DeviceStandIn.Port, wizard.cboPort.Items.Cast(Of String)())
            Assert.Equal(DeviceStandIn.Port, wizard.cboPort.SelectedItem)
            Assert.Equal("19200", wizard.cboBaud.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub CheckShowsPortChannelAndRate()
        Using New DeviceStandIn("C 3")
            ' The wizard shows code C as channel 1; across these tests the channel number is the
            ' code minus hex B, so hex 17 is 12 and hex 10 is 5.
            Dim wizard = Check("9600")
            Assert.Equal("Communication established", wizard.lblTitle.Text)
            Assert.EndsWith(DeviceStandIn.Port & ",  Channel 1,  9600 Baud", wizard.lblDescription.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CheckFindsTheDeviceOneRateLower()
        ' Position 2 is 4800, so the check at 9600 gets no answer, succeeds one rate lower and
        ' reselects 4800 in the list.
        Using New DeviceStandIn("17 2")
            Dim wizard = Check("9600")
            Assert.Equal("Communication established", wizard.lblTitle.Text)
            Assert.EndsWith("Channel 12,  4800 Baud", wizard.lblDescription.Text)
            Assert.Equal("4800", wizard.cboBaud.SelectedItem)
        End Using
    End Sub

    <Fact>
    Public Sub DeviceAtNoTriedRateGivesFailureAndBackReturnsToTheChoice()
        Dim wizard As Global.WireWiz.Dialog1
        Using New DeviceStandIn("C 5")
            ' Position 5 is 38400, a rate the check started at 9600 never reaches.
            wizard = Check("9600")
            Assert.Equal("Communication Failure", wizard.lblTitle.Text)
            Assert.False(wizard.btnNext.Visible)
            wizard.btnBack.PerformClick()
            Assert.Equal("Select Device parameters", wizard.lblTitle.Text)
            Assert.True(wizard.gbOptions.Visible)
            Assert.True(wizard.btnNext.Enabled)
        End Using
        ' The chosen port is gone now, so it can't be opened: that fails the same way.
        wizard.btnNext.PerformClick()
        Assert.Equal("Communication Failure", wizard.lblTitle.Text)
    End Sub

    <Fact>
    Public Sub SaveStoresChannelAndRateInDeviceAndSettings()
        Using device As New DeviceStandIn("C 3")
            ' After the check, Next leads to the change page, whose port list holds channel
            ' numbers.
            Dim wizard = Check("9600")
            wizard.btnNext.PerformClick()
            Assert.Equal("Change Parameters", wizard.lblTitle.Text)
            Assert.Equal("1", wizard.cboPort.SelectedItem)
            wizard.cboPort.SelectedItem = "5"
            wizard.cboBaud.SelectedItem = "19200"
            wizard.btnNext.PerformClick()
            Assert.Equal("Parameters updated", wizard.lblTitle.Text)
            ' Channel 5 is code hex 10 and 19200 is position 4; ATWR writes the channel code and
            ' the pending position, giving "10 4".
            Assert.Equal("10 4", File.ReadAllText(device.StatePath))

            ' Reload reads the saved settings back, so the asserts show the wizard persisted them.
            settings.Reload()
            Assert.Equal(DeviceStandIn.Port, settings.ComPort)
            Assert.Equal("19200", settings.BaudRate)
            ' The next start is preselected on the new rate, and its check finds the device there.
            Dim again = OpenParameters()
            Assert.Equal("19200", again.cboBaud.SelectedItem)
            again.btnNext.PerformClick()
            Assert.EndsWith("Channel 5,  19200 Baud", again.lblDescription.Text)
        End Using
    End Sub
End Class
