''' <summary>
''' Jobs 2 to 6 through the program's own code, against the board stand-in.
''' </summary>
Public Class BoardsTests

    Private Shared ReadOnly ThreeBoards As String() = {
        "01 LC-1001 Silo-North 1 9 125.4 21.5",
        "02 LC-1002 Silo-South 1 6 98.7 22.0",
        "0A LC-1010 Mixer-with-a-long-name 7 12 40 24.0 73=bags"}

    ' The general mode asks the user when the units differ: these boards share theirs.
    Private Shared ReadOnly SameUnitBoards As String() = {
        "01 LC-1001 Silo-North 1 9 125.4 21.5",
        "02 LC-1002 Silo-South 1 6 98.7 22.0"}

    ''' <summary>
    ''' Each line is one board for the board process, which Bus writes to boards.txt. The assertions
    ''' below read these fields from it: the address, serial number, calibration name, unit code,
    ''' then weight and temperature. The last field of board 0A is where its unit "bags" comes from.
    ''' </summary>
    <Fact>
    Public Sub PortSelectionListsTheSerialPortsOfThisMachine()
        Using bus As New Bus(ThreeBoards)
            ' The list is filled from the ports of the current directory. Bus has made that
            ' directory the one where the board process answers on COM7, so "Communications Port
            ' (COM7)" is among the items.
            GlobalConsts.F_SEL_PRT.ShowPorts(1)
            Assert.Contains("Communications Port (COM7)", GlobalConsts.F_SEL_PRT.Port_LIST.Items.Cast(Of String)())
            ' The number is parsed back out of the same display name, so the list text and the
            ' port number must agree.
            Assert.Equal(7, GlobalConsts.F_SEL_PRT.GetPortNumber_From_Name("Communications Port (COM7)"))
        End Using
    End Sub

    <Fact>
    Public Sub DiscoveryFindsEveryBoardAndTheCardVersion()
        Using bus As New Bus(ThreeBoards)
            ' Discover calls Is_ELRELIO_Port with port 7; it is true only when boards answered
            ' there.
            Assert.True(bus.Discover())
            ' The addresses keep the order of boards.txt, and "0A" stays as hex text.
            Assert.Equal({"01", "02", "0A"}, ELRELIO_BAT_COMMON.RS485addr_Arr)
            ' After discovery the current address is the first board's, with the ":" prefix that
            ' starts each command.
            Assert.Equal(":01", ELRELIO_BAT_COMMON.sRS485addr)
            Assert.Equal("ELRELIO-BAT V3.10", TwoOrMoreAddresses.Get_Version(""))
        End Using
    End Sub

    <Fact>
    Public Sub BoardInitReadsSerialNumberNameUnitAndResolution()
        Using bus As New Bus(ThreeBoards)
            Assert.True(bus.Discover())
            ' Both inits run before the getters, as the start-up calls them, and the getters then
            ' read the board at sRS485addr.
            GlobalConsts.Init_Resolution()
            GlobalConsts.Init_Calib_Name_R_Command()
            Assert.Equal("LC-1001", TwoOrMoreAddresses.Get_Serial_Number(""))
            Assert.Equal("Silo-North", GlobalConsts.GetCalibrationName())
            Assert.Equal("kg", TwoOrMoreAddresses.Get_Weight_unit())
            Assert.Equal("0.1", TwoOrMoreAddresses.Get_Weight_Resolution())
            ' A name over several words and a user-defined unit (code 7, then "#GU").
            ELRELIO_BAT_COMMON.sRS485addr = ":0A"
            Assert.Equal("Mixer-with-a-long-name", GlobalConsts.GetCalibrationName())
            Assert.Equal("bags", TwoOrMoreAddresses.Get_Weight_unit())
            Assert.Equal("1", TwoOrMoreAddresses.Get_Weight_Resolution())
        End Using
    End Sub

    <Fact>
    Public Sub WeightsAndTemperaturesComeFromEachBoard()
        Using bus As New Bus(ThreeBoards)
            Assert.True(bus.Discover())
            ELRELIO_BAT_COMMON.sRS485addr = ":02"
            ' The weight comes back as the board formats it ("98.70" for the 98.7 of its line), so
            ' the checks compare text, not numbers.
            Assert.Equal("98.70", ELRELIO_BAT_COMMON.Do_Send_command2("!", 0))
            ' GlobalCommand keeps the last command sent, here the weight command "!".
            Assert.Equal("!", ELRELIO_BAT_COMMON.GlobalCommand)
            Assert.Equal("22.0", ELRELIO_BAT_COMMON.Do_Send_command2("<", 0))
            ' "#LW" repeats the last weight, which the general mode compares with it.
            Assert.Equal("98.70", TwoOrMoreAddresses.GetLineFromSerialPortByCMD(":02#LW"))
        End Using
    End Sub

    <Fact>
    Public Sub TareOnAndOffChangeTheWeightAndTheTareStatus()
        Using bus As New Bus(ThreeBoards)
            Assert.True(bus.Discover())
            ' Traced on board 01: the tare status is "170" before "z", and "z" is echoed. The
            ' status is then "85" and the weight "0.0". "Z" is echoed too, and the weight goes
            ' back to 125.4.
            Assert.Equal("170", GlobalConsts.Master_M_Form.Get_TareStatus())
            Assert.Equal("z", ELRELIO_BAT_COMMON.Do_Send_command2("z", 0))
            Assert.Equal("85", GlobalConsts.Master_M_Form.Get_TareStatus())
            Assert.Equal("0.0", ELRELIO_BAT_COMMON.Do_Send_command2("!", 0))
            Assert.Equal("Z", ELRELIO_BAT_COMMON.Do_Send_command2("Z", 0))
            Assert.Equal("125.4", ELRELIO_BAT_COMMON.Do_Send_command2("!", 0))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheReportsAndTheWorkbook()
        Using bus As New Bus(SameUnitBoards)
            Dim form = bus.StartGeneralMode()
            ' Two passes of the general mode read every board's row before anything is saved.
            form.Do_GeneralMode2()
            form.Do_GeneralMode2()
            ' The row's Save: the file chosen in the dialog, then the UTF8 report (and from it the
            ' .xlsx) and the ANSI one.
            Dim report = Path.Combine(bus.Folder, "report.txt")
            ' These private fields are what the Save dialog and the row's button would fill, so
            ' reflection sets them directly.
            Bus.SetField(form, "SelectedDataLoggerFileName", report)
            Bus.SetField(form, "TodayNow", Now)
            Bus.SetField(form, "selectedBoard", 1)
            form.Do_saveData(vbTab, "")
            form.Do_saveData("", "")
            ' The ANSI report takes the chosen name with "-ANSI" added, as report.txt gives
            ' report-ANSI.txt.
            Assert.Contains("Silo-North", File.ReadAllText(Path.Combine(bus.Folder, "report-ANSI.txt")))
            Dim sheet = New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(bus.Folder, "report.xlsx"))).Workbook.Worksheets(1)
            Assert.Equal("Silo-North", sheet.Cells("A3").Text.Trim())
            ' The third argument is the number of decimal places compared, so 125.4 must match to
            ' three places.
            Assert.Equal(125.4, sheet.Cells("C3").GetValue(Of Double)(), 3)
            ' Save All: every board's weight and temperature, and the total.
            Bus.SetField(form, "selectedBoard", 0)
            ' Save All passes the total and every temperature in one call, with selectedBoard 0
            ' for all boards.
            form.Do_saveData(vbTab, form.Get_TotalWeight(), form.Get_ALL_Temperatures())
            sheet = New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(bus.Folder, "report.xlsx"))).Workbook.Worksheets(1)
            Assert.Equal("Silo-South", sheet.Cells("A6").Text.Trim())
            Assert.Equal(22.0, sheet.Cells("D6").GetValue(Of Double)(), 3)
            ' The total in B8 is 125.4 + 98.7 = 224.1, the sum of the two boards' weights.
            Assert.Equal(224.1, sheet.Cells("B8").GetValue(Of Double)(), 3)
            ' A save that fails says so, and the last save stays on show: a report that cannot be
            ' written, and readings short of a board (board 2 gave no weight).
            Dim lastSave = Bus.GetField(form, "LastSaveDateTime")
            ' A folder named blocked-UTF8.txt takes the path the UTF8 report of blocked.txt would
            ' use, so that write fails.
            Directory.CreateDirectory(Path.Combine(bus.Folder, "blocked-UTF8.txt"))
            Bus.SetField(form, "SelectedDataLoggerFileName", Path.Combine(bus.Folder, "blocked.txt"))
            For Each weights In {"125.4 224.1", "125.4 125.4"}
                ' Each round gets a later time than the first save; LastSaveDateTime must still
                ' equal lastSave.
                Bus.SetField(form, "TodayNow", Now.AddMinutes(1))
                ' Do_saveData waits on the modal "Attention" box, so Return is typed from another
                ' task while it waits.
                Dim pressOk = Threading.Tasks.Task.Run(Sub() Bus.Press("^Attention$", "Return"))
                form.Do_saveData(vbTab, weights, "21.5 22.0")
                pressOk.Wait()
                Assert.Equal(lastSave, Bus.GetField(form, "LastSaveDateTime"))
                Bus.SetField(form, "SelectedDataLoggerFileName", Path.Combine(bus.Folder, "short.txt"))
            Next
            ' The failed save of short.txt left no workbook behind.
            Assert.False(File.Exists(Path.Combine(bus.Folder, "short.xlsx")))
        End Using
    End Sub

    <Fact>
    Public Sub TheTotalVariantShowsAndSavesTheSumOfAllBoards()
        Using bus As New Bus(SameUnitBoards)
            ' As UseTotal.txt in the program's folder sets it at the start.
            BD_Total.Flag_Show_Total_Option = True
            Try
                Dim form = bus.StartGeneralMode()
                For pass = 1 To 3
                    form.Do_GeneralMode2()
                Next
                ' With the total option the Total button is shown and Save All is hidden.
                Assert.True(form.btnShowTotalWeght.Visible)
                Assert.False(form.btnSaveAll.Visible)
                form.btnShowTotalWeght.PerformClick()
                ' The click only sets the state; Do_ShowSelectedBoard then acts on it.
                Assert.Equal(frm_ELRELIO_BAT_BASIC_DISPLAY.ST_DL_Par.ShowTotalWeight2, Bus.GetField(form, "CurrST_DL_Par"))
                form.Do_ShowSelectedBoard()
                ' The single-board view's LED shows the sum: 125.4 + 98.7 = 224.1.
                Assert.Equal("224.1", GlobalConsts.Frm_SingleELRELIO_BAT.DLED_Weight.Text.Trim())
                ' The view's Save, once the file is chosen.
                Bus.SetField(form, "SelectedDataLoggerFileName", Path.Combine(bus.Folder, "total.txt"))
                Bus.SetField(form, "TodayNow", Now)
                ' This flag makes the next Do_ShowSelectedBoard save the view to the chosen file.
                GlobalConsts.Frm_SingleELRELIO_BAT.Flag_Save_OneBoard = True
                form.Do_ShowSelectedBoard()
                Dim report = File.ReadAllLines(Path.Combine(bus.Folder, "total-ANSI.txt"))
                Assert.StartsWith("Total of 2 load cell(s) info", report(0))
                ' Exactly one report line starts with "Total:", with the 224.1 kg sum after
                ' spaces.
                Assert.Matches("^Total: +224\.1 +kg", Assert.Single(report, Function(line) line.StartsWith("Total:")))
            Finally
                ' Back to all boards, as the view's Show All leaves the program.
                GlobalConsts.Frm_SingleELRELIO_BAT.btnShowAllBoards.PerformClick()
                GlobalConsts.Master_M_Form.Do_ShowSelectedBoard()
                BD_Total.Flag_Show_Total_Option = False
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UpdateDateTimeSetsTheClockOfEveryBoard()
        Using bus As New Bus(SameUnitBoards)
            Dim form = bus.StartGeneralMode()
            ' One call sets the clock of every board; each address is then read back separately.
            form.Do_RefreshDateTime()
            For Each address In {":01", ":02"}
                ELRELIO_BAT_COMMON.sRS485addr = address
                Assert.Equal(CStr(Now.Year), ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCYEAR))
                Assert.Equal(CStr(Now.Day), ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCDAY))
                Assert.Equal(CStr(Now.Hour), ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param(ELRELIO_BAT_COMMON.dtRTCHOUR))
            Next
            ' Received holds each line the board process printed for what it got, so "< :02k"
            ' shows that a command reached board 02.
            Assert.Contains("< :02k", bus.Received)
        End Using
    End Sub

    <Fact>
    Public Sub TestDataAreSavedEveryNPassesOfBasicDisplaySettings()
        Using bus As New Bus(SameUnitBoards)
            ' An N of 1 lets the SaveTestData state come round within the three passes below.
            File.WriteAllLines(Path.Combine(bus.Folder, "BasicDisplaySettings.txt"), {"Basic display settings", "Save test data every N passes: 1"})
            Dim form = bus.StartGeneralMode()
            For pass = 1 To 3
                form.Do_GeneralMode2()
            Next
            Assert.Equal(frm_ELRELIO_BAT_BASIC_DISPLAY.ST_DL_Par.SaveTestData, Bus.GetField(form, "CurrST_DL_Par"))
            form.Do_saveTestData2()
            ' The test data go to a folder beside the program's folder, one "Test-*" file per
            ' save.
            Dim saved = Directory.GetFiles(Path.Combine(bus.Folder, "..", "ELRELIO-BAT-BASIC-TEST-DATA"), "Test-*")
            Assert.Contains("#02 LC-1002 Silo-South", File.ReadAllText(Assert.Single(saved)))
        End Using
    End Sub

    <Fact>
    Public Sub SimulatedBoardsAnswerFromTheFileAndRealOnesFromThePort()
        Using bus As New Bus(SameUnitBoards)
            ' Board 01 is marked (R) and answers from the port. Board 02, marked "-", answers with
            ' the values of this file.
            File.WriteAllLines(Path.Combine(bus.Folder, SimulatingBoards.csSimulatingBoardsFile), {
                "address, SrNr, CN, unit, resolution, capacity, weight, temperature, real",
                "01, LC-1001, Silo-North, 1, 9, 1000, 125.4, 21.5, (R)",
                "02, SIM-0002, Simulated-South, 1, 9, 1000, 77.7, 30.5, -",
                "End"})
            ' The program says "Simulation Mode" when it reads the file; OK goes on.
            Dim pressOk = Threading.Tasks.Task.Run(Sub() Bus.Press("^Info$", "Return"))
            Try
                Assert.True(SimulatingBoards.Sim_Read_SimulatingBoards())
                pressOk.Wait()
                Assert.True(bus.Discover())
                Assert.Equal({"01", "02"}, ELRELIO_BAT_COMMON.RS485addr_Arr)
                ELRELIO_BAT_COMMON.sRS485addr = ":02"
                ' Board 02's serial number, weight and temperature are the file's values, not
                ' those of boards.txt.
                Assert.Equal("SIM-0002", TwoOrMoreAddresses.Get_Serial_Number(""))
                Assert.Equal("77.7", ELRELIO_BAT_COMMON.Do_Send_command2("!", 0))
                Assert.Equal("30.5", ELRELIO_BAT_COMMON.Do_Send_command2("<", 0))
                ELRELIO_BAT_COMMON.sRS485addr = ":01"
                Assert.Equal("21.5", ELRELIO_BAT_COMMON.Do_Send_command2("<", 0))
                Assert.Equal("9", ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param("05"))
                ' No ":??" query was sent, so discovery took the addresses from the file. ":01<"
                ' reached the port, and ":02<" never did.
                Assert.DoesNotContain("< :??", bus.Received)
                Assert.Contains("< :01<", bus.Received)
                Assert.DoesNotContain("< :02<", bus.Received)
            Finally
                ' The simulation flag is shared, so it is cleared even when an assertion fails.
                SimulatingBoards.Flag_SimulationLotOfBoards = False
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TheInvalidAddressFileNamesTheFaultyAddress()
        Using bus As New Bus(SameUnitBoards)
            File.WriteAllLines(Path.Combine(bus.Folder, "simulateInvalidRS485addrFile.txt"),
                               {"valid_Hex_RS485Address: 01", "invalid_Hex_RS485Address: 4F"})
            TwoOrMoreAddresses.Read_simulateInvalidRS485addrFile()
            Assert.Equal("4F", TwoOrMoreAddresses.invalid_Hex_RS485Address)
            File.Delete(Path.Combine(bus.Folder, "simulateInvalidRS485addrFile.txt"))
            ' The file is deleted and the shared field set to "3A", so the 4F read here does not
            ' carry to other tests.
            TwoOrMoreAddresses.invalid_Hex_RS485Address = "3A"
        End Using
    End Sub

End Class
