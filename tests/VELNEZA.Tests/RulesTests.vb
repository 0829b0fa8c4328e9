''' <summary>
''' The rules the jobs rest on: the 3-characters-per-Int32 packing of serial numbers, the RS485
''' address checks, the replies that carry no value, and the stable mode's filter.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub SerialNumbersPackThreeCharactersPerNumberUpToTwelve()
        TwoOrMoreAddresses.Get_Int32_Array_From_SerialNumber("AB-12345")
        Assert.Equal(&H41422DL, ELRELIO_BAT_COMMON.iCalib_SerialNumber(0))
        Assert.Equal(0L, ELRELIO_BAT_COMMON.iCalib_SerialNumber(3))
        Assert.Equal("AB-12345", TwoOrMoreAddresses.Get_SerialNumber_From_Int32_Array())
        TwoOrMoreAddresses.Get_Int32_Array_From_SerialNumber("ABCDEFGHIJKLMNO")
        Assert.Equal("ABCDEFGHIJKL", TwoOrMoreAddresses.Get_SerialNumber_From_Int32_Array())
    End Sub

    <Fact>
    Public Sub AddressListsAreCheckedEntryByEntry()
        Assert.Equal(58, TwoOrMoreAddresses.IsRS485addressesValid("3A"))
        Assert.Equal(-2, TwoOrMoreAddresses.IsRS485addressesValid("40"))
        Assert.Equal(-1, TwoOrMoreAddresses.IsRS485addressesValid("0a"))
        Assert.Equal(5, TwoOrMoreAddresses.IsRS485addressesValid("01" & vbCr & "05"))
        Assert.Equal(-2, TwoOrMoreAddresses.IsRS485addressesValid("01" & vbCr & "4F" & vbCr & "05"))
        Assert.Equal(-3, TwoOrMoreAddresses.IsRS485addressesValid("01" & vbCr & "5"))
        Assert.Equal(-4, TwoOrMoreAddresses.IsRS485addressesValid("01" & vbCr & "0x"))
    End Sub

    <Fact>
    Public Sub RepliesWithoutAValueGiveNothing()
        Using bus As New Bus("01 LC-1001 Silo-North 1 9 125.4 21.5")
            Assert.True(bus.Discover())
            ' The board answers "?" to a parameter it does not have.
            Assert.Equal("", ELRELIO_BAT_COMMON.ReadELRELIO_BAT_Param("999"))
            ' The master address (cloud) may stay silent: no retries, no dialog, "".
            ELRELIO_BAT_COMMON.sRS485addr = KeepAlive.RS485ADDR_MASTER
            Assert.Equal("", TwoOrMoreAddresses.Do_Send_command("#ZF", 0))
            Assert.Equal(1, bus.Received.FindAll(Function(line) line = "< :40#ZF").Count)
        End Using
    End Sub

    <Fact>
    Public Sub StableModeHoldsTheDisplayThenFollowsTheFastAverage()
        Dim folder = Path.Combine(Path.GetTempPath(), "velneza-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
        ' The four-line layout that Read_FastFilterConfig documents: fMostWeightIsMore keeps 0.7.
        File.WriteAllLines("FastFilterConfig.txt", {"slowBufferSize:10", "fastBufferSize:4", "islowDeltaStableFactor: 10", "ifastDeltaChangedWgtFactor: 10"})
        FastFilter.Read_FastFilterConfig()
        FastFilter.gfResolutionFastFilter = 0.01
        FastFilter.Create_FastFilterTest_txt()
        FastFilter.slowBufferCounter = 0
        FastFilter.Flag_UseStableModeByApplication = True
        Try
            For Each reading In {9.75, 9.75, 9.75, 9.75, 9.75, 10.25, 10.25, 10.25, 10.25, 10.25, 10}
                FastFilter.ShowStableWeightOnDisplay(reading)
            Next
            ' Within the band of 0.1, and 7 of 10 readings (not more than 0.7) on one side: held.
            Assert.Equal(10.0, CDbl(FastFilter.ShowStableWeightOnDisplay(10.25)), 3)
            ' Out of the band, by less than 10 bands: the average of the last 4 readings.
            FastFilter.ShowStableWeightOnDisplay(12)
            Assert.Equal(11.0625, CDbl(FastFilter.ShowStableWeightOnDisplay(12)), 3)
        Finally
            FastFilter.Flag_UseStableModeByApplication = False
        End Try
    End Sub

End Class
