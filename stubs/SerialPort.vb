' Stand-in for System.IO.Ports.SerialPort, whose Mono version raises no DataReceived.
' The ports are the files in the folder named by SERIAL_PORTS_DIR; what a device sends is
' appended to its port's file. In the global namespace, so it is found before System.IO.Ports.
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Public Class SerialPort

	Public Event DataReceived As EventHandler(Of SerialDataReceivedEventArgs)
	Public Event ErrorReceived As EventHandler(Of SerialErrorReceivedEventArgs)

	Public Property PortName As String = "COM1"
	Public Property BaudRate As Integer = 9600
	Public Property DataBits As Integer = 8
	Public Property Parity As Parity = Parity.None
	Public Property StopBits As StopBits = StopBits.One
	Public Property Handshake As Handshake = Handshake.None
	Public Property NewLine As String = vbLf
	Public Property Encoding As Encoding = Encoding.ASCII
	Public Property ReceivedBytesThreshold As Integer = 1
	Public Property ReadTimeout As Integer = -1
	Public Property WriteTimeout As Integer = -1
	Public Property RtsEnable As Boolean

	Private Const READ_BUFFER_SIZE As Integer = 4096
	Private ReadOnly Puffer As New List(Of Byte)
	Private ReadOnly Ereignis As New Object
	Private Datei As FileStream

	Public Shared Function GetPortNames() As String()
		Dim Ordner As String = Environment.GetEnvironmentVariable("SERIAL_PORTS_DIR")
		If Ordner Is Nothing OrElse Not Directory.Exists(Ordner) Then Return New String() {}
		Return (From Pfad In Directory.GetFiles(Ordner)
				Where Not Pfad.EndsWith(".description") Order By Pfad
				Select Path.GetFileName(Pfad)).ToArray()
	End Function

	Public ReadOnly Property IsOpen As Boolean
		Get
			Return Datei IsNot Nothing
		End Get
	End Property

	Public Sub Open()
		If IsOpen Then Throw New InvalidOperationException("The port is already open.")
		Dim Pfad As String = Path.Combine(Environment.GetEnvironmentVariable("SERIAL_PORTS_DIR"), PortName)
		Dim Stream As New FileStream(Pfad, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
		Stream.Seek(0, SeekOrigin.End)
		Puffer.Clear()
		Datei = Stream
		Dim Leser As New Thread(AddressOf Empfangen) With {.IsBackground = True}
		Leser.Start(Stream)
	End Sub

	' Waits, as the real port does, until a running DataReceived handler has returned; called
	' from inside that handler, it does not wait.
	Public Sub Close()
		SyncLock Ereignis
			SyncLock Puffer
				If Datei IsNot Nothing Then Datei.Dispose()
				Datei = Nothing
			End SyncLock
		End SyncLock
	End Sub

	Public Sub DiscardInBuffer()
		SyncLock Puffer
			PrüfeOffen()
			Datei.Seek(0, SeekOrigin.End)
			Puffer.Clear()
		End SyncLock
	End Sub

	Public Sub DiscardOutBuffer()
		PrüfeOffen()
	End Sub

	Public Function ReadLine() As String
		Dim Ende As Byte() = Encoding.GetBytes(NewLine)
		Dim Beginn As Date = Date.UtcNow
		Do
			SyncLock Puffer
				PrüfeOffen()
				Einlesen()
				For i As Integer = 0 To Puffer.Count - Ende.Length
					If Puffer.Skip(i).Take(Ende.Length).SequenceEqual(Ende) Then
						Dim Zeile As String = Encoding.GetString(Puffer.Take(i).ToArray())
						Puffer.RemoveRange(0, i + Ende.Length)
						Return Zeile
					End If
				Next
			End SyncLock
			If ReadTimeout >= 0 AndAlso (Date.UtcNow - Beginn).TotalMilliseconds > ReadTimeout Then
				Throw New TimeoutException("The operation has timed out.")
			End If
			Thread.Sleep(10)
		Loop
	End Function

	Private Sub PrüfeOffen()
		If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
	End Sub

	' Moves what was appended to the port's file into the buffer; returns the number of new bytes.
	Private Function Einlesen() As Integer
		Dim Block(READ_BUFFER_SIZE - 1) As Byte
		Dim Anzahl As Integer = Datei.Read(Block, 0, Block.Length)
		Puffer.AddRange(Block.Take(Anzahl))
		Return Anzahl
	End Function

	' The reading thread of one Open: raises the events off the UI thread, as the real port does.
	Private Sub Empfangen(Stream As Object)
		Do
			Dim Neu As Integer, Anzahl As Integer
			SyncLock Puffer
				If Datei IsNot Stream Then Exit Sub
				Neu = Einlesen()
				Anzahl = Puffer.Count
			End SyncLock
			If Neu > 0 AndAlso Anzahl > READ_BUFFER_SIZE Then
				RaiseEvent ErrorReceived(Me, New SerialErrorReceivedEventArgs With {.EventType = SerialError.RXOver})
			End If
			If Neu > 0 AndAlso Anzahl >= ReceivedBytesThreshold Then
				SyncLock Ereignis
					RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs())
				End SyncLock
			Else
				Thread.Sleep(20)
			End If
		Loop
	End Sub

End Class

Public Class SerialDataReceivedEventArgs
	Inherits EventArgs
End Class

Public Class SerialErrorReceivedEventArgs
	Inherits EventArgs

	Public Property EventType As SerialError
End Class
