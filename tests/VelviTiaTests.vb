Imports System.Configuration
Imports Melvevan.Libraries.VelviTia
Imports Melvevan.Libraries.VelviTia.ApplicationFeedback
Imports Melvevan.Libraries.VelviTia.Files

''' <summary>
''' The VelviTia library's jobs, through its own classes.
''' </summary>
Public Class VelviTiaTests

    <Fact>
    Public Sub EncryptsAndDecryptsAFileAndAWrongPasswordLeavesNoOutput()
        Using t As New TempFolder
            Dim lstProgress As New List(Of ProgressEventArgs)
            ' Every progress event lands in lstProgress, so later asserts read Success and Message
            ' from the most recent one.
            Dim oEvents As New cApplicationEvents(New cApplicationEvents.ProgressEventEventHandler(Sub(e) lstProgress.Add(e)))
            ' Joining 0 through 2999 with commas gives 13,889 characters, so the cipher works on a
            ' multi-kilobyte file and its progress is expected to reach 100.
            Dim sPlain As String = t.File("plain.txt", String.Join(",", Enumerable.Range(0, 3000)))
            Dim oCrypt As New cEncryption("secret", oEvents)
            oCrypt.EncryptFile(sPlain, t.Child("plain.enc"))
            oCrypt.DecryptFile(t.Child("plain.enc"), t.Child("back.txt"))
            Assert.Equal(File.ReadAllText(sPlain), File.ReadAllText(t.Child("back.txt")))
            Assert.NotEqual(File.ReadAllBytes(sPlain), File.ReadAllBytes(t.Child("plain.enc")))
            Assert.Contains(lstProgress, Function(e) e.ProgressType = ProgressType.eml_Progress AndAlso e.Value = 100)
            Assert.True(lstProgress.Last().Success)

            ' A second instance with another password is wired to the same handler, so Last() now
            ' reflects this failed decryption.
            Call New cEncryption("wrong", oEvents).DecryptFile(t.Child("plain.enc"), t.Child("bad.txt"))
            Assert.False(lstProgress.Last().Success)
            Assert.StartsWith("The file did not decrypt correctly", lstProgress.Last().Message)
            ' A failed decryption is expected to leave no output file at all, not a partial one.
            Assert.False(File.Exists(t.Child("bad.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ChecksumsOfAFile()
        Using t As New TempFolder
            ' The nine-digit check text has fixed, known digests; the CRC is compared as eight
            ' uppercase hex digits and the MD5 as thirty-two lowercase ones.
            Dim sFile As String = t.File("check.txt", "123456789")
            Assert.Equal("CBF43926", FileHelpers.GetFileCRC(sFile))
            Assert.Equal("25f9e794323b453885f5181f1b624d0b", cMD5.MD5OfFile(sFile))
        End Using
    End Sub

    <Fact>
    Public Sub TemporaryFilesAreDeletedOnlyPastTheCacheSize()
        ' With CacheSize 2, cleaning up after two files keeps them all; a third file pushes the
        ' count past the limit, and the next CleanUp is expected to remove all three, not just the
        ' extra one.
        Dim oTemp As New cTemporaryFiles With {.CacheSize = 2}
        Dim lstFiles As New List(Of String)
        For i As Integer = 1 To 2
            lstFiles.Add(oTemp.GetTempFileName())
            File.WriteAllText(lstFiles.Last(), "x")
        Next
        oTemp.CleanUp()
        Assert.True(lstFiles.All(Function(f) File.Exists(f)))
        lstFiles.Add(oTemp.GetTempFileName("named.tmp"))
        File.WriteAllText(lstFiles.Last(), "x")
        oTemp.CleanUp()
        Assert.True(lstFiles.All(Function(f) Not File.Exists(f)))
    End Sub

    <Fact>
    Public Sub PalettesComeFromTheResource()
        Assert.Contains("WarmEarth", Palettes.PaletteManager.GetPalettes())
        ' An empty name is expected to give the same colours as WarmEarth, so that palette serves
        ' as the default.
        Dim aDefault() As Color = Palettes.PaletteManager.GetPalette("")
        Assert.Equal(Palettes.PaletteManager.GetPalette("WarmEarth"), aDefault)
        Assert.NotEmpty(aDefault)
        ' The second argument sets the alpha of every returned colour, here 100.
        Assert.All(Palettes.PaletteManager.GetPalette("WarmEarth", 100), Sub(c) Assert.Equal(100, c.A))
        Assert.Equal(100, Palettes.PaletteManager.GetRandomColour(aDefault, 100).A)
    End Sub

    <Fact>
    Public Sub SettingsProvidersSaveAValueAndReadItBack()
        ' The same round trip runs against both providers; the cast gives the array a single
        ' element type.
        For Each oProvider As SettingsProvider In {CType(New CustomFileSettingsProvider, SettingsProvider), New CustomSettings.UserFileSettingsProvider}
            oProvider.Initialize("test", Nothing)
            Dim oProperty As New SettingsProperty("Colour") With {.PropertyType = GetType(String), .SerializeAs = SettingsSerializeAs.String, .Provider = oProvider}
            oProperty.Attributes.Add(GetType(UserScopedSettingAttribute), New UserScopedSettingAttribute)
            Dim oProperties As New SettingsPropertyCollection
            oProperties.Add(oProperty)
            Dim oValues As New SettingsPropertyValueCollection
            ' A Guid makes the value unique, so a value left over from an earlier run cannot
            ' satisfy the read-back.
            Dim sValue As String = "blue " & Guid.NewGuid().ToString()
            oValues.Add(New SettingsPropertyValue(oProperty) With {.PropertyValue = sValue})
            oProvider.SetPropertyValues(New SettingsContext, oValues)
            Assert.Equal(sValue, oProvider.GetPropertyValues(New SettingsContext, oProperties)("Colour").PropertyValue)
        Next
    End Sub

    <Fact>
    Public Sub GenericFeedbackReachesHandlersAndAbortComesBack()
        Dim lstMessages As New List(Of String)
        Dim fFeedback As New GenericFeedback.ApplicationFeedbackEventHandler(Sub(e) lstMessages.Add(e.MessageLevel.ToString & ":" & e.Message))
        ' The handler requests an abort once the value passes 50, and UpdateProgress passes that
        ' back through bAbort: 40 leaves it False and 60 sets it True.
        Dim fProgress As New GenericFeedback.ApplicationProgressEventHandler(Sub(e) e.Abort = (e.Value > 50))
        Dim bAbort As Boolean
        AddHandler GenericFeedback.ApplicationFeedback, fFeedback
        AddHandler GenericFeedback.ApplicationProgress, fProgress
        ' The handlers sit on shared events, so Finally removes them even when an assert fails,
        ' keeping them out of other tests.
        Try
            GenericFeedback.WarningFeedback("careful")
            GenericFeedback.UpdateProgress("half", 40, "", bAbort)
            Assert.False(bAbort)
            GenericFeedback.UpdateProgress("more", 60, "", bAbort)
            Assert.True(bAbort)
        Finally
            RemoveHandler GenericFeedback.ApplicationFeedback, fFeedback
            RemoveHandler GenericFeedback.ApplicationProgress, fProgress
        End Try
        ' Only the warning reaches the feedback handler; the two progress updates add no messages.
        Assert.Equal({"eml_Warning:careful"}, lstMessages)
    End Sub

    <Fact>
    Public Sub GeneralHelpers()
        ' 2048 bytes gives "2.00 Kb" and 3 × 1048576 gives "3.00 Mb", each with two decimals.
        Assert.Equal("2.00 Kb", General.ReduceBytes(2048))
        Assert.Equal("3.00 Mb", General.ReduceBytes(3 * 1048576))
        ' 90 s gives zero-padded minutes and seconds with a trailing space and no hours part; 7205
        ' s is 2 h 0 m 5 s and keeps the zero minutes.
        Assert.Equal("01m 30s ", General.ReduceTime(TimeSpan.FromSeconds(90)))
        Assert.Equal("02h 00m 05s ", General.ReduceTime(TimeSpan.FromSeconds(7205)))
        ' Flag names are comma-joined without spaces, with Hidden ahead of ReadOnly whatever order
        ' they were combined in.
        Assert.Equal("Hidden,ReadOnly", General.AttributesString(FileAttributes.ReadOnly Or FileAttributes.Hidden))
        Assert.Equal("C:\data\", General.QualifyPath("C:\data"))
        Assert.Equal("", General.QualifyPath(""))
        ' The 26-character path is cut to exactly 12 by keeping the drive and the file name and
        ' putting "...." in place of the folders between them.
        Assert.Equal("C:....\f.txt", General.TruncatePath("C:\a\bbbbbbbbbbbbbbbb\f.txt", 12))
        Dim sText As String = "Words " & New String("x"c, 500)
        Assert.Equal(sText, General.DeCompressString(General.CompressString(sText)))
    End Sub

    <Fact>
    Public Sub DebugMessagesAndSilentErrorsAreWrittenToTheDebugFile()
        ' The Guid tag lets the asserts find this run's entries among whatever the debug files
        ' already hold.
        Dim sTag As String = Guid.NewGuid().ToString()
        ErrorHandling.GenericDebug.Silent = True
        ErrorHandling.GenericDebug.HandleError(New ApplicationException("boom " & sTag))
        ErrorHandling.GenericDebug.DebugMessage("note " & sTag)
        ' Every *_Debug.txt file in DebugPath is read and joined, since the test does not pin down
        ' which file receives the entries.
        Dim sLog As String = String.Join("", Directory.GetFiles(ErrorHandling.GenericDebug.DebugPath, "*_Debug.txt").Select(AddressOf File.ReadAllText))
        Assert.Contains("Message   : boom " & sTag, sLog)
        Assert.Contains(vbTab & "note " & sTag, sLog)
    End Sub

    <Fact>
    Public Sub WithoutALicenceFileTheProductIsNotLicensed()
        Dim dtExpiry As Date
        Dim oLicensing As New Licensing.cLicensing("FileSavvy")
        ' An empty first argument and an arbitrary serial are both expected to fail, and a failed
        ' check leaves a non-empty LastLicenseError.
        Assert.False(Licensing.cLicensing.IsFullProduct("", "FileSavvy"))
        Assert.False(oLicensing.CheckLicense("ANY-SERIAL", dtExpiry))
        Assert.NotEqual("", oLicensing.LastLicenseError)
    End Sub

End Class
