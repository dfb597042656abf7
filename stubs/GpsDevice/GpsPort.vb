' Stand-in for a GPS receiver (a device): the serial port it talks on gives the lines of an NMEA log file, one per read.
Namespace GpsDevice

    Public Class GpsPort
        Implements IDisposable
        Private Rdr As IO.StreamReader

        ''' <summary>The port name; here the path of the NMEA file the receiver plays back.</summary>
        Public Property PortName As String = ""
        Public Property BaudRate As Integer = 4800

        Public Sub New()
        End Sub
        Public Sub New(ByVal PortName As String)
            Me.PortName = PortName
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Rdr IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            If Not IO.File.Exists(PortName) Then Throw New IO.IOException("The port '" & PortName & "' does not exist.")
            Rdr = New IO.StreamReader(PortName)
        End Sub

        ''' <summary>The next sentence, or Nothing when the receiver has no more to send.</summary>
        Public Function ReadLine() As String
            If Rdr Is Nothing Then Throw New InvalidOperationException("The port is closed.")
            Return Rdr.ReadLine()
        End Function

        Public Sub Close()
            If Rdr IsNot Nothing Then Rdr.Dispose()
            Rdr = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace
