' Stand-in for WMI (System.Management), which Mono does not implement. It answers
' "SELECT <properties> FROM Win32_SerialPort" with the ports of the serial port stand-in:
' DeviceID is the port's name, Description the text of its file <name>.description.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

	Public Class ManagementObjectSearcher
		Implements IDisposable

		Private ReadOnly Abfrage As String

		Public Sub New(queryString As String)
			Abfrage = queryString
		End Sub

		Public Function [Get]() As ManagementObjectCollection
			Dim Treffer As Match = Regex.Match(Abfrage, "^\s*SELECT\s+(.+?)\s+FROM\s+(\w+)\s*$", RegexOptions.IgnoreCase)
			Dim Ergebnis As New ManagementObjectCollection()
			' Queries on any other class give an empty collection here, unlike WMI.
			If Not Treffer.Success OrElse Not Treffer.Groups(2).Value.Equals("Win32_SerialPort", StringComparison.OrdinalIgnoreCase) Then
				Return Ergebnis
			End If
			Dim Ordner As String = Environment.GetEnvironmentVariable("SERIAL_PORTS_DIR")
			For Each Name As String In Global.SerialPort.GetPortNames()
				Dim Beschreibungsdatei As String = Path.Combine(Ordner, Name & ".description")
				Dim Werte As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
					{"DeviceID", Name},
					{"Description", If(File.Exists(Beschreibungsdatei), File.ReadAllText(Beschreibungsdatei).Trim(), "")}}
				Dim Objekt As New ManagementObject()
				For Each Eigenschaft As String In Treffer.Groups(1).Value.Split(","c)
					Eigenschaft = Eigenschaft.Trim()
					' Only DeviceID and Description get values; other properties stay Nothing
					' here, where WMI fills real ones and rejects unknown names.
					Objekt.Properties.Add(New PropertyData With {.Name = Eigenschaft, .Value = If(Werte.ContainsKey(Eigenschaft), Werte(Eigenschaft), Nothing)})
				Next
				Ergebnis.Objekte.Add(Objekt)
			Next
			Return Ergebnis
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class ManagementObjectCollection
		Implements IEnumerable, IDisposable

		Friend ReadOnly Objekte As New List(Of ManagementObject)

		Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
			Return Objekte.GetEnumerator()
		End Function

		Public Sub Dispose() Implements IDisposable.Dispose
		End Sub
	End Class

	Public Class ManagementObject
		Public ReadOnly Property Properties As New List(Of PropertyData)
	End Class

	Public Class PropertyData
		Public Property Name As String
		Public Property Value As Object
	End Class

End Namespace
