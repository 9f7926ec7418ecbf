' Reads speed readings from a serial device, turns each pulse count into a scale speed, shows it
' and copies it to the clipboard. At load the form finds the device's COM port by a
' case-insensitive match on its description, fills the port list and selects that port. Start
' opens the port and attaches the handlers. ArduPort_DataReceived reads one CRLF-ended line per
' event on a worker thread and passes it to WerteSpeichern on the UI thread. Stop only sets
' StopSignal, and the next DataReceived call closes the port. The scale list and the mph box set
' fields that WerteSpeichern reads for each later reading.
Imports System
Imports System.IO.Ports
Imports System.Text
Imports System.ComponentModel
Imports System.Management

Public Class Form1

	Private Const VERSION As String = "Version: 4.0"
	Private Const NAME_AUSGABEDATEI As String = "ALMENIX_Alverio (Arduino).csv"
	Private Const GERAETE_NAME As String = "Speed-Cat PLUS"
	Private Const KENNUNG_START As String = "*"
	Private Const KENNUNG_ENDE As String = "%"
	Private Const FELD_TRENNZEICHEN As String = ";"
	Private Const DATUMSFORMAT As String = "dd.MM.yyyy HH:mm:ss"

	Private AusgabeDatei As String = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop) & "/" & NAME_AUSGABEDATEI

	Private ComPortName As String
	''' <summary>
	''' Written on the UI thread and read in ArduPort_DataReceived on the serial thread. While True,
	''' the next received data closes the port instead of being read.
	''' </summary>
	Private StopSignal As Boolean = False
	Private AnzahlFehlerhaft As Integer = 0
	Private AnzahlMessungen As Integer = 0
	Private ComPort As SerialPort
	Private sw As IO.StreamWriter
	''' <summary>
	''' These defaults equal the first entry of DB_Massstab, and both feed the speed formula in
	''' WerteSpeichern.
	''' </summary>
	Private Massstab As Integer = 87
	Private Geber_Wirkdurchmesser As Single = 5.95
	Private Impulse_pro_Umdrehung As Single = 8
	Private Geschwindigkeitssumme As Single = 0
	Private GeschwindigkeitsAnzahl As Single = 0
	''' <summary>
	''' Starts True, so the first run after start can reach the clipboard without reading 0 first.
	''' </summary>
	Private neue_Messung As Boolean = True
	Private konstante_Geschwindigkeit As Boolean = False
	Private Anzahl_vergangener_Sekunden As Single = 0
	Private mph As Boolean = False
	''' <summary>
	''' Last computed speed, 0 until the first valid reading. The copy buttons put this value on the
	''' clipboard.
	''' </summary>
	Private Geschwindigkeit As Single
	Private AutoClipboard As Boolean = True

	Public Event UnhandledException As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventHandler

	''' <summary>
	''' Matches WerteSpeichern, so that method can be passed to BeginInvoke with one string.
	''' </summary>
	Private Delegate Sub EmpfangeneDatenVerarbeiten(Text As String)

	Private Sub btn_Start_Click(sender As Object, e As EventArgs) Handles btn_Start.Click

		'quick fix gegen gelegentliche "Null referenz"Ausnahme 
		If (cmb_Ports.SelectedIndex = -1) Then
			MessageBox.Show("Board: 'Speed-Cat PLUS' nicht gefunden", "Geräte-Port finden ...")
			Exit Sub
		End If

		If (ComPortName <> CStr(cmb_Ports.SelectedItem) AndAlso ComPort.IsOpen) Then
			'Anderer Port angesprochen, wird gleich geschlossen und neu geöffnet.
			btn_Stop_Click(sender, EventArgs.Empty)
			btn_Start.Text = "Start"
		End If

		ComPortName = CStr(cmb_Ports.SelectedItem)

		' Removing before adding keeps each handler attached once, however often Start is pressed.
		' Removing a handler that is not attached does nothing.
		RemoveHandler ComPort.DataReceived, AddressOf ArduPort_DataReceived
		RemoveHandler ComPort.ErrorReceived, AddressOf ArduPort_ErrorReceived

		' A port that is still open keeps its settings and is reused, for example after Stop when
		' no data has arrived since.
		If (Not ComPort.IsOpen) Then
			Try
				With ComPort
					.PortName = ComPortName                                 ' wird durch COM-Port Auto-finder ohnehin gesetzt
					.BaudRate = 9600                                        ' ich glaube, Speed-Cat sendet nur mit 9.600 bps
					.DataBits = 8
					.Parity = Parity.None
					.StopBits = StopBits.One
					.NewLine = vbCrLf                                       ' Telegrammabschluß
					.ReceivedBytesThreshold = 1                             ' Mindestanzahl zu empfangender Bytes für das DataReceived-Ereignis
					.Encoding = System.Text.Encoding.ASCII
					.Handshake = Handshake.None

					.WriteTimeout = 2000
					.ReadTimeout = 2000
					.Open()                                                 ' Port mit oben stehenden Eigenschaften öffnen
				End With

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Fehler beim Port-Open",
									MessageBoxButtons.OK, MessageBoxIcon.Error)
				Exit Sub
			End Try
		End If

		btn_Stop.Enabled = True
		btn_Start.Enabled = False
		btn_Start.Text = "Fortsetzen"
		StopSignal = False

		' Drops bytes that arrived while no handler was attached, so readings from before the
		' start are not shown.
		ComPort.DiscardInBuffer()                                           ' Buffer im Porttreiber löschen
		ComPort.DiscardOutBuffer()

		AddHandler ComPort.DataReceived, AddressOf ArduPort_DataReceived
		AddHandler ComPort.ErrorReceived, AddressOf ArduPort_ErrorReceived

		ComPort.RtsEnable = True

	End Sub

	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		btn_Stop.Enabled = False
		btn_Start.Enabled = True
		lbl_Version.Text = VERSION
		' Sends application-wide unhandled exceptions to the handler that closes the port and ends
		' the program.
		AddHandler My.Application.UnhandledException, AddressOf MyApplication_UnhandledException

		My.Computer.Clipboard.SetText(1)
		Me.MaximizeBox = False
		' Returns Nothing when no matching device exists. Then no entry is selected, and
		' btn_Start_Click stops at its check of SelectedIndex.
		ComPortName = FindeComPort(GERAETE_NAME)

		For Each PortName As String In SerialPort.GetPortNames
			cmb_Ports.Items.Add(PortName)
			If PortName = ComPortName Then
				cmb_Ports.SelectedIndex = cmb_Ports.Items.Count - 1
			End If
		Next

		' Selecting an entry in the loop above raises cmb_Ports_SelectedIndexChanged while ComPort
		' is still Nothing. That is why the port is created only here and that handler checks for
		' Nothing.
		ComPort = New SerialPort()

	End Sub


	''' <summary>
	''' Queries the WMI Win32_SerialPort objects and returns the DeviceID of the first one whose
	''' Description contains TeilGerätename, ignoring case, or Nothing. A DeviceID counts only if it
	''' starts with COM and a matching Description was read earlier in the same object. On a match
	''' the form title is prefixed with the description and port.
	''' </summary>
	Public Function FindeComPort(TeilGerätename As String) As String

		Dim Suchergebnis As String = Nothing

		Dim myManagementObjectSearcher As New ManagementObjectSearcher("SELECT Description, DeviceID FROM Win32_SerialPort")
		Dim myManagementObjectCollection As ManagementObjectCollection = myManagementObjectSearcher.Get()
		Dim GeräteGefunden As Boolean = False
		Dim Beschreibung As String = ""

		For Each MyManagementObject As ManagementObject In myManagementObjectCollection
			For Each myPropertyData As PropertyData In MyManagementObject.Properties
				Select Case myPropertyData.Name

					Case "Description"
						Beschreibung = myPropertyData.Value.ToString()
						If Beschreibung.ToLower.Contains(TeilGerätename.ToLower) Then
							GeräteGefunden = True
						Else
							GeräteGefunden = False
						End If

					Case "DeviceID"
						If (GeräteGefunden) Then
							If myPropertyData.Value.ToString().StartsWith("COM") Then
								Suchergebnis = myPropertyData.Value.ToString()
								Me.Text = Beschreibung & " an " & Suchergebnis & ": " & Me.Text
								If GeräteGefunden Then
									' Leaves only the property loop; the check after it leaves the
									' device loop.
									Exit For
								End If
							End If
						End If

				End Select
			Next
			If (GeräteGefunden) Then
				Exit For
			End If
		Next

		myManagementObjectSearcher.Dispose()
		myManagementObjectCollection.Dispose()
		GC.Collect()

		Return Suchergebnis

	End Function

	Private Sub btn_Stop_Click(sender As Object, e As EventArgs) Handles btn_Stop.Click

		' Closing is left to ArduPort_DataReceived, which closes the port on its next call once
		' StopSignal is set. Until data arrives the port stays open.
		If (ComPort.IsOpen) Then
			StopSignal = True
			btn_Stop.Enabled = False
			btn_Start.Enabled = True
		End If

		Try
			ComPort.RtsEnable = False                                           ' Nicht benötigt mit USB-PID ...
		Catch ex As IO.IOException
			MessageBox.Show(ex.Message, ComPort.PortName)
		End Try

	End Sub


	Private Sub WerteSpeichern(Wertestring As String)

		'hier Anzeige bearbeiten

		cmb_Ports.Enabled = False

		AnzahlMessungen += 1
		Dim Geschwindigkeitswert As Integer
		'messungen gezählt, um Impulse pro Sekunde zu bestimmen 
		GeschwindigkeitsAnzahl += 1

		' Lines without both marks only increase the counters and change nothing else. This
		' includes the error text sent from ArduPort_DataReceived.
		If Wertestring.StartsWith(KENNUNG_START) _
										AndAlso Wertestring.EndsWith(KENNUNG_ENDE) Then
			' Drops one mark character from each end, e.g. '*0100%' becomes '0100'.
			Wertestring = Wertestring.Substring(1,
							Wertestring.Length - (KENNUNG_START & KENNUNG_ENDE).Length)
			' Keeps at most four characters, so '12345' is read as 1234.
			Wertestring = Microsoft.VisualBasic.Left(Wertestring, 4)

			' A marked line that is no number changes nothing, as an unmarked one.
			If Not Integer.TryParse(Wertestring, Geschwindigkeitswert) Then Exit Sub

			' Example with the defaults and a count of 100: 100 / 8 = 12.5, times 5.95 and pi =
			' 233.66, times 36 = 8411.6, divided by 10000 = 0.8412, times 87 = 73.18.
			Geschwindigkeit = ((Geschwindigkeitswert / Impulse_pro_Umdrehung * Geber_Wirkdurchmesser * 3.1415927F * 36) / 10000) * Massstab

			If (mph) Then
				' Example: 73.18 / 1.6 = 45.74, which becomes 46 below.
				Geschwindigkeit = Geschwindigkeit / 1.6
			End If
			' CInt rounds to the nearest whole number, and halves go to the even one. The result
			' is kept in the Single field.
			Geschwindigkeit = CInt(Geschwindigkeit)
			Anzeige.Text = Geschwindigkeit

			' A zero reading re-arms the clipboard copy for the next run.
			If Geschwindigkeit = 0 Then
				neue_Messung = True
			End If

			' Counts non-zero readings, one per received line, not clock time. At 20 it marks the
			' speed as constant and starts counting again.
			If Geschwindigkeit > 0 Then
				Anzahl_vergangener_Sekunden += 1
				If (Anzahl_vergangener_Sekunden = 20) Then
					konstante_Geschwindigkeit = True
					Anzahl_vergangener_Sekunden = 0
				End If
			End If


			If Not Geschwindigkeit = 0 Then
				' Non-zero speeds below 5 are raised to 5 after the display was already set
				' above. So the display can show 3 while the clipboard and the copy buttons get 5.
				If (Geschwindigkeit < 5) Then
					Geschwindigkeit = 5
				End If
				' The speed reaches the clipboard only once per run. That run must first have read
				' 0, then collected 20 non-zero readings. Anzahl_vergangener_Sekunden is reset only on
				' reaching 20, not when the speed drops to 0.
				If (konstante_Geschwindigkeit And neue_Messung And AutoClipboard) Then
					My.Computer.Clipboard.SetText(Geschwindigkeit)
					konstante_Geschwindigkeit = False
					neue_Messung = False
				End If
			End If
		End If
	End Sub


	Private Sub ArduPort_DataReceived(sender As Object, e As SerialDataReceivedEventArgs)

		'hier Daten empfangen

		Dim Wertestring As String
		Try
			If (StopSignal) Then
				' Closing inside the handler ends the run that Stop began, so later data raises no
				' events.
				ComPort.Close()
			Else
				' ReadLine waits up to ReadTimeout of 2000 ms for a CRLF. A timeout or a closed
				' port goes to the Catch.
				Wertestring = ComPort.ReadLine()
				' DataReceived runs off the UI thread. WerteSpeichern touches controls, so it is
				' marshalled to the UI thread with BeginInvoke, which does not wait: the UI thread may
				' itself be waiting in ComPort.Close for this handler to return.
				Me.BeginInvoke(New EmpfangeneDatenVerarbeiten(AddressOf WerteSpeichern), Wertestring)
			End If
		Catch ex As Exception
			Me.BeginInvoke(New EmpfangeneDatenVerarbeiten(AddressOf WerteSpeichern), "IOException in DataReceived")
		End Try
	End Sub

	Private Sub ArduPort_ErrorReceived(sender As Object, e As SerialErrorReceivedEventArgs)

		' Runs on the serial thread. One general box is always shown, then one more for each known
		' error type.
		MessageBox.Show("SerialPort Error: " & e.ToString())

		Select Case e.EventType
			Case SerialError.Frame
				MessageBox.Show("Die Hardware hat einen Rahmenfehler erkannt.")
			Case SerialError.Overrun
				MessageBox.Show("Ein Zeichenpufferüberlauf ist aufgetreten. Das nächste Zeichen geht verloren.")
			Case SerialError.RXOver
				MessageBox.Show("Ein Empfangspufferüberlauf ist aufgetreten. Die Kapazität des Empfangspuffers ist erschöpft, oder es wurde ein Zeichen nach dem Dateiendezeichen (EOF, end-of-file) empfangen.")
			Case SerialError.RXParity
				MessageBox.Show("Die Hardware hat einen Paritätsfehler erkannt.")
			Case SerialError.TXFull
				MessageBox.Show("Die Anwendung hat versucht, ein Zeichen zu übertragen, aber die Kapazität des Sendepuffers war erschöpft.")
			Case SerialError.RXOver Or SerialError.Overrun
		End Select

	End Sub

	Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

		' Set first, so a DataReceived call that is already running closes the port instead of
		' reading.
		StopSignal = True

		Try
			' Detached before closing, so no more lines are queued to a form that is closing.
			RemoveHandler ComPort.DataReceived, AddressOf ArduPort_DataReceived

			ComPort.RtsEnable = False                                           ' Nicht benötigt mit USB-PID ...
			If (ComPort.IsOpen) Then
				ComPort.Close()
			End If

		Catch ex As IO.IOException
			MessageBox.Show(ex.Message, "FormClosing")
		Finally
			If (sw IsNot Nothing) Then
				sw.Close()
			End If
		End Try

	End Sub

	Private Sub cmb_Ports_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Ports.SelectedIndexChanged

		btn_Stop.Enabled = False
		btn_Start.Enabled = True
		btn_Start.Text = "Start"

		If (ComPort IsNot Nothing) Then
			' Closing here ends any run. After a new selection, Start opens the port again under
			' the new name.
			ComPort.Close()
		End If

	End Sub

	Private Sub MyApplication_UnhandledException(sender As Object,
											e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) _
												Handles Me.UnhandledException

		MessageBox.Show("*** Unbehandelte Ausnahme ***")
		If (ComPort.IsOpen) Then
			ComPort.RtsEnable = False
			ComPort.Close()
		End If

		If (sw IsNot Nothing) Then
			sw.Close()
		End If
		' Makes the application exit once the port and writer are closed.
		e.ExitApplication = True
	End Sub

	Private Sub DB_Massstab_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DB_Massstab.SelectedIndexChanged
		' Each index sets the scale factor and encoder diameter used by later readings, and any
		' other index leaves both unchanged. Example: index 1 gives 120 and 3.75, so a count of
		' 100 yields 63.62 and is shown as 64.
		If DB_Massstab.SelectedIndex = 0 Then
			Massstab = 87
			Geber_Wirkdurchmesser = 5.95
		ElseIf DB_Massstab.SelectedIndex = 1 Then
			Massstab = 120
			Geber_Wirkdurchmesser = 3.75
		ElseIf DB_Massstab.SelectedIndex = 2 Then
			Massstab = 160
			Geber_Wirkdurchmesser = 3.75
		ElseIf DB_Massstab.SelectedIndex = 3 Then
			Massstab = 45
			Geber_Wirkdurchmesser = 5.95
		ElseIf DB_Massstab.SelectedIndex = 4 Then
			Massstab = 32
			Geber_Wirkdurchmesser = 5.95
		ElseIf DB_Massstab.SelectedIndex = 5 Then
			Massstab = 22
			Geber_Wirkdurchmesser = 5.95
		ElseIf DB_Massstab.SelectedIndex = 6 Then
			Massstab = 76
			Geber_Wirkdurchmesser = 5.95
		End If
	End Sub

	Private Sub Checkbox_mph_CheckedChanged(sender As Object, e As EventArgs) Handles Checkbox_mph.CheckedChanged
		' Only readings after the change are converted. The shown value is not recomputed.
		If Checkbox_mph.Checked = True Then
			mph = True
		Else
			mph = False
		End If
	End Sub

	Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
		Process.Start("https://almenix-alverio.de")
	End Sub

	''' <summary>
	''' Copies the last computed speed as text. Before any reading this is 0.
	''' </summary>
	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

		My.Computer.Clipboard.SetText(Geschwindigkeit)

	End Sub

	Private Sub Checkbox_Auto_Clipboard_CheckedChanged(sender As Object, e As EventArgs) Handles Checkbox_Auto_Clipboard.CheckedChanged

		' While the box is off, the flags in WerteSpeichern stay set. Turning it on during a
		' constant run therefore copies on the next non-zero reading.
		If Checkbox_Auto_Clipboard.Checked = True Then
			AutoClipboard = True
		Else
			AutoClipboard = False
		End If
	End Sub

	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
		My.Computer.Clipboard.SetText(Geschwindigkeit)
	End Sub

End Class
