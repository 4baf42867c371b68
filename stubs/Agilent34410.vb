' Stand-in for the 34410 IVI-COM driver and the multimeter behind it: it reads the signals
' of a bench file and measures those that the switch unit connects (see README.md).
Namespace Agilent.Agilent34410.Interop

    Public Enum Agilent34410TriggerSourceEnum
        Agilent34410TriggerSourceImmediate
    End Enum

    Public Enum Agilent34410MeasurementFunctionEnum
        Agilent34410MeasurementFunctionDCVoltage
        Agilent34410MeasurementFunctionDCCurrent
        Agilent34410MeasurementFunctionFrequency
        Agilent34410MeasurementFunctionResistance
        Agilent34410MeasurementFunctionResistanceFourWire
    End Enum

    Public Enum Agilent34410ThermistorTypeEnum
        Agilent34410ThermistorType10KOhm
    End Enum

    Public Enum Agilent34410ResolutionEnum
        Agilent34410ResolutionFivePointFivePOSITIONDigits
    End Enum

    Public Class Agilent34410

        ' the overload reading of an open resistance input
        Friend Const Overload As Double = 9.9E+37

        ' the signals of the bench file: each on its channels, for one measurement function
        Private signals As New List(Of (Channels As String(), MeasurementFunction As Agilent34410MeasurementFunctionEnum, Value As Double))

        Public ReadOnly Property Identity As New Agilent34410Identity
        Public ReadOnly Property Trigger As New Agilent34410Trigger
        Public ReadOnly Property Measurement As New Agilent34410Measurement(Me)
        Public ReadOnly Property Voltage As New Agilent34410Voltage
        Public ReadOnly Property Current As New Agilent34410Current
        Public ReadOnly Property Frequency As New Agilent34410Frequency
        Public ReadOnly Property Resistance As New Agilent34410RangeSetting
        Public ReadOnly Property FResistance As New Agilent34410RangeSetting
        Public ReadOnly Property Temperature As New Agilent34410Temperature(Me)

        ' read the bench file: SIMULATED_BENCH where set, else bench.txt beside the program
        Public Sub Initialize(resourceName As String, idQuery As Boolean, reset As Boolean, optionString As String)
            ' Unlike the real driver, which opens a session to the instrument at resourceName,
            ' this stub ignores resourceName, idQuery and reset and throws unless the options hold
            ' Simulate=true.
            RequireSimulate(optionString)
            Dim benchFile = If(Environment.GetEnvironmentVariable("SIMULATED_BENCH"), Path.Combine(AppContext.BaseDirectory, "bench.txt"))
            Dim lines = File.ReadAllLines(benchFile)
            signals.Clear()
            For lineNumber = 1 To lines.Length
                Dim line = lines(lineNumber - 1).Trim()
                Dim fields = line.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
                Dim measurementFunction As Agilent34410MeasurementFunctionEnum
                Dim value As Double
                If line = "" OrElse line.StartsWith("'") Then
                    Continue For
                ElseIf fields(0) = "IDN" Then
                    ' maker,model,serial,firmware
                    Dim idn = line.Substring(3).Split(","c)
                    Identity.InstrumentModel = idn(1).Trim()
                    Identity.InstrumentFirmwareRevision = idn(3).Trim()
                ElseIf fields.Length = 3 AndAlso [Enum].TryParse("Agilent34410MeasurementFunction" + fields(1), measurementFunction) AndAlso Double.TryParse(fields(2), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then
                    signals.Add((Channels(fields(0)), measurementFunction, value))
                Else
                    Throw New FormatException(String.Format("Bench file {0}, line {1} ""{2}"": expected <channel list> <function> <value>", benchFile, lineNumber, line))
                End If
            Next
        End Sub

        ' the value of the first signal of this function whose channels are all closed
        Friend Function Reading(measurementFunction As Agilent34410MeasurementFunctionEnum) As Double
            For Each signal In signals
                If signal.MeasurementFunction = measurementFunction AndAlso signal.Channels.All(AddressOf ClosedChannels.Contains) Then Return signal.Value
            Next
            ' nothing connected: an open resistance input overloads, the others read 0
            If measurementFunction = Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionResistance OrElse measurementFunction = Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionResistanceFourWire Then Return Overload
            Return 0
        End Function

        ' end the session: the meter no longer sees the bench
        Public Sub Close()
            signals.Clear()
        End Sub

    End Class

    Public Class Agilent34410Identity
        ''' <summary>
        ''' These three give fixed text in this stub, where the real driver reports its own
        ''' revision, vendor and description.
        ''' </summary>
        Public ReadOnly Property Revision As String = "1.0 stand-in"
        Public ReadOnly Property Vendor As String = "stubs/ stand-in"
        Public ReadOnly Property Description As String = "Stand-in driver simulating the multimeter from a bench file"
        Public Property InstrumentModel As String
        Public Property InstrumentFirmwareRevision As String
    End Class

    Public Class Agilent34410Trigger
        Public Property TriggerSource As Agilent34410TriggerSourceEnum
        Public Property TriggerCount As Integer = 1
        Public Property SampleCount As Integer = 1
    End Class

    Public Class Agilent34410Measurement

        Private ReadOnly meter As Agilent34410

        Public Sub New(meter As Agilent34410)
            Me.meter = meter
        End Sub

        Public Property MeasurementFunction As Agilent34410MeasurementFunctionEnum

        ' one reading per trigger and sample, DC volts less the null value while the null is on
        Public Function Read() As Double()
            Dim value = meter.Reading(MeasurementFunction)
            If MeasurementFunction = Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionDCVoltage AndAlso meter.Voltage.DCVoltage.NullState Then
                value -= meter.Voltage.DCVoltage.NullValue
            End If
            Return Enumerable.Repeat(value, meter.Trigger.TriggerCount * meter.Trigger.SampleCount).ToArray()
        End Function

    End Class

    Public Class Agilent34410Voltage
        Public ReadOnly Property DCVoltage As New Agilent34410DCVoltage
    End Class

    Public Class Agilent34410DCVoltage
        Public Property Range As Double
        Public Property NullValue As Double
        Public Property NullState As Boolean
    End Class

    Public Class Agilent34410Current
        Public ReadOnly Property DCCurrent As New Agilent34410RangeSetting
    End Class

    Public Class Agilent34410RangeSetting
        ''' <summary>
        ''' Range settings are only stored in this stub and never change a reading, where the real
        ''' driver sends them to the meter.
        ''' </summary>
        Public Property Range As Double
    End Class

    Public Class Agilent34410Frequency
        Public Property Aperture As Double
    End Class

    Public Class Agilent34410Temperature

        Public ReadOnly Property Thermistor As Agilent34410Thermistor

        Public Sub New(meter As Agilent34410)
            Thermistor = New Agilent34410Thermistor(meter)
        End Sub

    End Class

    Public Class Agilent34410Thermistor

        Private ReadOnly meter As Agilent34410

        Public Sub New(meter As Agilent34410)
            Me.meter = meter
        End Sub

        ' degrees C of the connected resistance by the beta equation: 10 kOhm at 25 C, beta 3977 K
        Public Function Measure(thermistorType As Agilent34410ThermistorTypeEnum, resolution As Agilent34410ResolutionEnum) As Double
            ' Both arguments are ignored in this stub, where the real driver passes the thermistor
            ' type and resolution on to the meter.
            Dim ohms = meter.Reading(Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionResistance)
            If ohms = Agilent34410.Overload Then Return ohms
            Return 1 / (1 / 298.15 + Math.Log(ohms / 10000) / 3977) - 273.15
        End Function

    End Class

End Namespace
