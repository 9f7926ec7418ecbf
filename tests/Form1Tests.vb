' Drives Form1 as the program joins it, through the serial port and WMI stand-ins.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests
	Implements IDisposable

	''' <summary>
	''' xUnit creates one instance per Fact, so each test gets its own random folder of port files.
	''' </summary>
	Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
	''' <summary>
	''' Read by reflection, so the port descriptions written by the tests contain whatever device
	''' name Form1 holds.
	''' </summary>
	Private ReadOnly Gerät As String = CStr(Feld("GERAETE_NAME").GetValue(Nothing))
	Private Form As Form1

	Public Sub New()
		Directory.CreateDirectory(Ordner)
		' Set before any test builds the form, because GetPortNames and the WMI query read this
		' variable each time they are called.
		Environment.SetEnvironmentVariable("SERIAL_PORTS_DIR", Ordner)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Form.Close()
		Form.Dispose()
		Directory.Delete(Ordner, True)
	End Sub

	''' <summary>
	''' Finds private shared or instance fields by name; GetField returns Nothing for an absent
	''' name, so a renamed field fails at GetValue.
	''' </summary>
	Private Shared Function Feld(Name As String) As FieldInfo
		Return GetType(Form1).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance)
	End Function

	Private Sub Port(Name As String, Beschreibung As String)
		' The empty file is the port itself; the .description file beside it becomes the trimmed
		' WMI Description.
		File.WriteAllText(Path.Combine(Ordner, Name), "")
		File.WriteAllText(Path.Combine(Ordner, Name & ".description"), Beschreibung)
	End Sub

	Private Sub Starte()
		Form = New Form1()
		Form.Show()
	End Sub

	''' <summary>
	''' Application.DoEvents processes pending messages between checks, so work queued for the UI
	''' thread can run while the test waits; it gives up after 10 seconds.
	''' </summary>
	Private Sub Warte(Bedingung As Func(Of Boolean))
		Dim Ende As Date = Date.UtcNow.AddSeconds(10)
		Do Until Bedingung()
			If Date.UtcNow > Ende Then Throw New TimeoutException()
			Application.DoEvents()
			Threading.Thread.Sleep(10)
		Loop
	End Sub

	Private Function PortOffen() As Boolean
		Return Feld("ComPort").GetValue(Form).IsOpen
	End Function

	' Appends one line to COM7 as the board does, then waits until the form has taken it.
	Private Sub Sende(Zeile As String)
		' Waiting for AnzahlMessungen to grow shows the line was handled even when the display
		' does not change, which BadLines_ChangeNothing relies on.
		Dim Vorher As Integer = Feld("AnzahlMessungen").GetValue(Form)
		File.AppendAllText(Path.Combine(Ordner, "COM7"), Zeile & vbCrLf)
		Warte(Function() Feld("AnzahlMessungen").GetValue(Form) > Vorher)
	End Sub

	Private Function Messe(Zählwert As Integer) As String
		' A count of 100 becomes *0100%: an asterisk, four zero-padded digits and a percent sign.
		Sende(String.Format("*{0:0000}%", Zählwert))
		Return Form.Anzeige.Text
	End Function

	Private Sub StarteMessung()
		Port("COM7", "USB " & Gerät)
		Starte()
		Form.btn_Start.PerformClick()
	End Sub

	<Fact>
	Public Sub Start_ListsPortsAndSelectsTheBoard()
		Port("COM3", "Kommunikationsanschluss")
		Port("COM7", "USB " & Gerät)
		Starte()
		Assert.Equal("Version: 4.0", Form.lbl_Version.Text)
		Assert.Equal({"COM3", "COM7"}, Form.cmb_Ports.Items.Cast(Of String)())
		Assert.Equal("COM7", Form.cmb_Ports.SelectedItem)
		Assert.StartsWith("USB " & Gerät & " an COM7: ", Form.Text)
		' "1" is the clipboard text right after start; later tests use it to show that nothing was
		' copied.
		Assert.Equal("1", Clipboard.GetText())
	End Sub

	<Fact>
	Public Sub Measure_ShowsTheScaleSpeed()
		StarteMessung()
		Assert.Equal("Fortsetzen", Form.btn_Start.Text)
		Assert.True(Form.btn_Stop.Enabled)
		' A count of 100 at the default scale shows 73, the base value the other tests compare
		' against.
		Assert.Equal("73", Messe(100))
	End Sub

	<Fact>
	Public Sub Scale_ChangesScaleAndWheelTogether()
		StarteMessung()
		' For the same count of 100, index 2 shows 85 and index 3 shows 38.
		Form.DB_Massstab.SelectedIndex = 2
		Assert.Equal("85", Messe(100))
		Form.DB_Massstab.SelectedIndex = 3
		Assert.Equal("38", Messe(100))
	End Sub

	<Fact>
	Public Sub Mph_DividesBy1Point6()
		StarteMessung()
		Form.Checkbox_mph.Checked = True
		' 46 against the 73 shown in km/h matches a division by about 1.6.
		Assert.Equal("46", Messe(100))
	End Sub

	<Fact>
	Public Sub Clipboard_CopiesOnceAfterZeroAnd20Readings()
		StarteMessung()
		' A zero reading plus 19 readings of 100 leave the clipboard alone, the 20th copies 73,
		' and 20 more do not copy again.
		Messe(0)
		For i As Integer = 1 To 19
			Messe(100)
		Next
		Assert.Equal("1", Clipboard.GetText())
		Messe(100)
		Assert.Equal("73", Clipboard.GetText())
		Clipboard.SetText("x")
		For i As Integer = 1 To 20
			Messe(100)
		Next
		Assert.Equal("x", Clipboard.GetText())
	End Sub

	<Fact>
	Public Sub Clipboard_OffCopiesNothing_Button1CopiesAtLeast5()
		StarteMessung()
		Form.Checkbox_Auto_Clipboard.Checked = False
		Messe(0)
		For i As Integer = 1 To 20
			Messe(100)
		Next
		Assert.Equal("1", Clipboard.GetText())
		' The display shows 4 for a count of 5, yet Button1 puts 5 on the clipboard.
		Assert.Equal("4", Messe(5))
		Form.Button1.PerformClick()
		Assert.Equal("5", Clipboard.GetText())
	End Sub

	<Fact>
	Public Sub Stop_ClosesOnTheNextReading_StartReopens()
		StarteMessung()
		Messe(100)
		Form.btn_Stop.PerformClick()
		' Written directly rather than through Sende: the test waits for the port to close, and
		' 120 must not reach the display.
		File.AppendAllText(Path.Combine(Ordner, "COM7"), "*0120%" & vbCrLf)
		Warte(Function() Not PortOffen())
		Assert.Equal("73", Form.Anzeige.Text)
		Form.btn_Start.PerformClick()
		Assert.True(PortOffen())
		Assert.Equal("88", Messe(120))
		' A reading taken while the UI thread is busy must not keep the port from closing.
		File.AppendAllText(Path.Combine(Ordner, "COM7"), "*0100%" & vbCrLf)
		Threading.Thread.Sleep(500)
		Dim Schließen As Task = Task.Run(Sub() Feld("ComPort").GetValue(Form).Close())
		Dim Geschlossen As Boolean = Schließen.Wait(2000)
		' Pumps messages afterwards so a blocked handler and Close can finish before Dispose.
		Warte(Function() Schließen.IsCompleted)
		Assert.True(Geschlossen)
	End Sub

	<Fact>
	Public Sub BadLines_ChangeNothing()
		StarteMessung()
		Messe(100)
		Sende("*0120")
		Assert.Equal("73", Form.Anzeige.Text)
		Sende("*01x0%")
		Assert.Equal("73", Form.Anzeige.Text)
		Sende("*0120%")
		Warte(Function() Form.Anzeige.Text = "88")
	End Sub

	<Fact>
	Public Sub FindeComPort_MatchesAPartIgnoringCase_PassesOverOthers()
		Port("COM3", "Kommunikationsanschluss")
		' Although the description is exactly the device name, the test expects no port selected
		' after start.
		Port("ttyACM0", Gerät)
		Starte()
		Dim Titel As String = Form.Text
		Assert.Equal(-1, Form.cmb_Ports.SelectedIndex)
		Assert.Null(Form.FindeComPort("nicht vorhanden"))
		Assert.Equal(Titel, Form.Text)
		Port("COM7", "usb " & Gerät.ToLower() & " board")
		' COM7 is added after start and still found, matched by a part of its description in
		' another case.
		Assert.Equal("COM7", Form.FindeComPort(Gerät.ToUpper()))
	End Sub

	<Fact>
	Public Sub ChangingThePort_ClosesItAndResetsTheButtons()
		Port("COM3", "Kommunikationsanschluss")
		StarteMessung()
		Form.cmb_Ports.SelectedIndex = 0
		Assert.False(PortOffen())
		Assert.Equal("Start", Form.btn_Start.Text)
		Assert.True(Form.btn_Start.Enabled)
		Assert.False(Form.btn_Stop.Enabled)
	End Sub

End Class
