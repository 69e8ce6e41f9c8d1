''' <summary>
''' The type of Common.TCPClient, the Modbus TCP link. Nothing in the program calls a member of it
''' yet, so it holds none: the serial port and the USB link carry every exchange.
''' </summary>
Public Class ModbusTCP

End Class
