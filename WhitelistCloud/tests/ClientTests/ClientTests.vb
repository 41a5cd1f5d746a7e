Imports System.IO
Imports System.Threading.Tasks
Imports WhitelistCloud
Imports Xunit

Namespace ClientTests
''' <summary>
''' Each test calls ReloadSettings first so that reads come from the settings file and not from
''' items already held in memory by an earlier test.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub AnItemNeverSetReadsItsTypesDefault()
        Window.ReloadSettings()
        ' A fresh GUID in "N" form gives a key that no test has written, so every typed read below
        ' sees a missing item.
        Dim name As String = Guid.NewGuid().ToString("N")
        ' The test expects each typed read of a missing key to return that type's default: an
        ' empty string, 0, False, DateTime.MinValue and 0.0.
        Assert.Equal(String.Empty, WCSettings.StringItem(name))
        Assert.Equal(0, WCSettings.IntegerItem(name))
        Assert.False(WCSettings.BooleanItem(name))
        Assert.Equal(DateTime.MinValue, WCSettings.DateTimeItem(name))
        Assert.Equal(0.0, WCSettings.DoubleItem(name))
    End Sub

    <Fact>
    Public Sub AValueWrittenIsKeptAcrossAReloadUnderItsOwnType()
        Window.ReloadSettings()
        WCSettings.IntegerItem("kept") = 3
        WCSettings.DateTimeItem("kept") = New DateTime(2024, 5, 6, 7, 8, 9)

        ' Clearing the cached items again means the asserts below can only pass if the two writes
        ' reached the settings file.
        Window.ReloadSettings()

        Assert.Equal(3, WCSettings.IntegerItem("kept"))
        Assert.Equal(New DateTime(2024, 5, 6, 7, 8, 9), WCSettings.DateTimeItem("kept"))
        ' The same key holds an integer and a date side by side, and reading it as a string still
        ' gives the empty default, so the test expects each type to keep its own values.
        Assert.Equal(String.Empty, WCSettings.StringItem("kept"))
    End Sub
End Class

Public Class WindowRuleTests
    <Fact>
    Public Sub GetIntervalMillisecondsGivesTheEntrysWaitAndTheLongestForTheOthers()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            ' The waits are hours in milliseconds: 3600000 is 1 hour and 604800000 is 7 days. A
            ' 30-day month would be 2592000000, which is past Integer.MaxValue (2147483647), so
            ' "Off" and the monthly entry are expected to give that maximum.
            Dim expected As New Dictionary(Of String, Integer) From {
                {"Off", Integer.MaxValue}, {"Once an Hour", 3600000}, {"Twice a Day", 43200000},
                {"Once Per Day", 86400000}, {"Once A Week", 604800000}, {"Once Per Month", Integer.MaxValue}}
            For Each entry As KeyValuePair(Of String, Integer) In expected
                Assert.Equal(entry.Value, Window.Run(form, "GetIntervalMilliseconds", entry.Key))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AddFileFromDragDropSkipsAnotherTypeAndRefusesAFileOfMaxFileSize()
        Using form As WhitelistCloud.WhitelistCloud = Window.Open()
            Dim message As Label = Window.Member(Of Label)(form, "LabelStop")
            Dim text As String = Path.Combine(Window.Folder, "notes.txt")
            File.WriteAllText(text, "notes")
            Dim big As String = Path.Combine(Window.Folder, "big.exe")
            Using stream As FileStream = File.Create(big)
                ' The file is set to exactly AppGlobals.MaxFileSize bytes, so the test expects the
                ' refusal to apply at that size and not only above it.
                stream.SetLength(AppGlobals.MaxFileSize)
            End Using

            Dim before As String = message.Text
            ' The text file is expected to be skipped: the task ends True and the label text stays
            ' the same.
            Dim skipped = CType(Window.Run(form, "AddFileFromDragDrop", text, 1), Task(Of Boolean))
            Window.Pump(Function() skipped.IsCompleted)
            Assert.True(skipped.Result)
            Assert.Equal(before, message.Text)

            Dim refused = CType(Window.Run(form, "AddFileFromDragDrop", big, 1), Task(Of Boolean))
            ' The pump waits for the label text to change as well as for the task, so the assert
            ' on the message does not run before the window updates it.
            Window.Pump(Function() refused.IsCompleted AndAlso message.Text <> before)
            Assert.False(refused.Result)
            Assert.Equal("500", message.Text)
            ' A refused file must not add a row to the search grid.
            Assert.Equal(0, Window.Member(Of DataGridView)(form, "DataGridViewSearch").Rows.Count)
            File.Delete(big)
        End Using
    End Sub
End Class
End Namespace
