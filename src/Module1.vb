Friend Module Module1

    Sub Main()

        'declare driver variables
        Dim dmm As New Agilent.Agilent34410.Interop.Agilent34410
        Dim switch As Agilent.Agilent34980A.Interop.IAgilent34980A2 = New Agilent.Agilent34980A.Interop.Agilent34980AClass

        Try

            'declare local variables
            Dim optionsString As String

            ' ***** CHANGE THESE TO SUIT YOUR SYSTEM *****
            optionsString = "Cache=true, InterchangeCheck=false, QueryInstrStatus=false, RangeCheck=true, RecordCoercions=false, Simulate=true"
            ' ********************************************

            ' initialize the instrument
            dmm.Initialize("TCPIP0::dmm-host.example::inst0::INSTR", False, False, optionsString)
            ' Both Initialize calls pass False for the ID query and reset flags, so neither
            ' instrument is reset. Settings this program does not write keep whatever state
            ' the instrument already had.
            switch.Initialize("TCPIP0::203.0.113.206::inst0::INSTR", False, False, optionsString)

            ' display status
            Console.WriteLine("  Driver Initialized")
            Console.WriteLine("Revision:    " + dmm.Identity.Revision)
            Console.WriteLine("Vendor:      " + dmm.Identity.Vendor)
            Console.WriteLine("Description: " + dmm.Identity.Description)
            Console.WriteLine("Model:       " + dmm.Identity.InstrumentModel)
            Console.WriteLine("FirmwareRev: " + dmm.Identity.InstrumentFirmwareRevision)
            Console.WriteLine()

            ' setup
            dmm.Trigger.TriggerSource = Agilent.Agilent34410.Interop.Agilent34410TriggerSourceEnum.Agilent34410TriggerSourceImmediate
            ' These trigger settings stay in effect for every Read below, so each array index
            ' 0 relies on them.
            dmm.Trigger.TriggerCount = 1
            dmm.Trigger.SampleCount = 1

            ' close the applicable switch path for measuring DC Volts
            switch.Route.Close("3019,3911")

            ' configure the multimeter to measure DC Volts
            dmm.Measurement.MeasurementFunction = Agilent.Agilent34410.Interop.Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionDCVoltage
            dmm.Voltage.DCVoltage.Range = 10.0

            ' get the DC Volts measurement
            Dim DCvoltsArray As Double()
            DCvoltsArray = dmm.Measurement.Read()
            Dim DCvoltsMeas As Double
            ' With TriggerCount and SampleCount both 1, each Read returns one reading, so
            ' element 0 is the only value.
            DCvoltsMeas = DCvoltsArray(0)
            Console.WriteLine("Raw DC Volts measurement: {0} Volts", DCvoltsMeas)

            ' set the NullValue property to the first DC Volts measurement. Enable the null function
            dmm.Voltage.DCVoltage.NullValue = DCvoltsMeas
            ' With the null enabled, later DC volts readings have NullValue subtracted. For
            ' example, a raw 1.234 V reading set as the null makes a following 1.236 V reading
            ' show as 0.002 V.
            dmm.Voltage.DCVoltage.NullState = True

            ' get the DC Volts measurement
            Dim DCvoltsArray2 As Double()
            DCvoltsArray2 = dmm.Measurement.Read()
            Dim DCvoltsMeas2 As Double
            DCvoltsMeas2 = DCvoltsArray2(0)
            Console.WriteLine("DC Volts measurement after Null operation: {0} Volts", DCvoltsMeas2)
            Dim NullWentWell As Boolean
            ' The null counts as good when the nulled reading is within ±0.02 V of zero. For
            ' example, 0.016 V gives True and -0.025 V gives False.
            NullWentWell = Math.Abs(DCvoltsMeas2) < 0.02

            ' disable the null function so it doesn't affect other measurements
            dmm.Voltage.DCVoltage.NullState = False

            ' -----------------------------------------------------------------------------------
            ' Connect the multimeter to the DC Current terminals
            ' Configure the multimeter for current measurements (Fuse 1)
            ' -----------------------------------------------------------------------------------

            ' close the applicable switch path for Current Fuse 1
            ' open previously closed switch path and close appropriate path for DC Current Fuse 1
            switch.Route.Open("3019,3911")
            ' The old path is opened before the new one is closed, so only one path connects
            ' the multimeter at a time.
            switch.Route.Close("3041,3931")

            ' configure the multimeter to measure DC Current
            dmm.Measurement.MeasurementFunction = Agilent.Agilent34410.Interop.Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionDCCurrent
            dmm.Current.DCCurrent.Range = 0.1

            ' get the DC Current measurement
            Dim DCcurrArray As Double()
            DCcurrArray = dmm.Measurement.Read()
            Console.WriteLine("DC Current measurement: {0} Amps", DCcurrArray(0))

            ' -----------------------------------------------------------------------------------
            ' Connect the multimeter to the Frequency/Digital input terminals
            ' Configure the multimeter for frequency measurements
            ' -----------------------------------------------------------------------------------

            ' close the applicable switch path for frequency/digital inputs,
            ' open previously closed switch path and close appropriate path for frequency/digital inputs
            switch.Route.Open("3041,3931")
            ' Frequency uses the same switch channels as the DC volts path. Only the
            ' multimeter function changes.
            switch.Route.Close("3019,3911")

            ' configure the multimeter to measure frequency
            dmm.Measurement.MeasurementFunction = Agilent.Agilent34410.Interop.Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionFrequency
            ' The aperture is the gate time for each frequency reading, here 0.1 s.
            dmm.Frequency.Aperture = 0.1

            ' get the Frequency measurement
            Dim readingsArray As Double()
            readingsArray = dmm.Measurement.Read()
            Console.WriteLine("Frequency measurement: {0} Hz", readingsArray(0))

            ' -----------------------------------------------------------------------------------
            ' Connect the multimeter to two of the Resistor Thermistor terminals
            ' Configure the multimeter for 2-Wire Resistance measurements
            ' -----------------------------------------------------------------------------------

            ' close the applicable switch path for 2-Wire Resistance,
            ' open previously closed switch path and close appropriate path for Resistance
            switch.Route.Open("3019,3911")
            switch.Route.Close("3005,3911")

            ' configure the multimeter to measure 2-Wire Resistance
            dmm.Measurement.MeasurementFunction = Agilent.Agilent34410.Interop.Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionResistance
            dmm.Resistance.Range = 10000.0

            ' get the 2-Wire Resistance measurement
            Dim resistArray As Double()
            resistArray = dmm.Measurement.Read()
            Console.WriteLine("2-Wire Resistance measurement: {0} Ohms", resistArray(0))

            ' -----------------------------------------------------------------------------------
            ' Connect the multimeter to the Resistor Thermistor terminals
            ' Configure the multimeter for 4-Wire Resistance measurements
            ' -----------------------------------------------------------------------------------

            ' close the appropriate switch paths for 4-Wire Resistance,
            ' open previously closed paths and close appropriate paths for 4-Wire Resistance
            switch.Route.Open("3005,3911")
            switch.Route.Close("3005,3025,3911, 3922")

            ' configure the multimeter to measure 4-Wire Resistance
            dmm.Measurement.MeasurementFunction = Agilent.Agilent34410.Interop.Agilent34410MeasurementFunctionEnum.Agilent34410MeasurementFunctionResistanceFourWire
            dmm.FResistance.Range = 10000.0

            ' get the 4-Wire Resistance measurement
            Dim readingsArray2 As Double()
            readingsArray2 = dmm.Measurement.Read()
            Console.WriteLine("4-Wire Resistance measurement: {0} Ohms", readingsArray2(0))

            ' revert back to 2-Wire Resistance
            ' open previously closed paths and close appropriate path for Thermistor measurements
            switch.Route.Open("3005,3025,3911,3922")
            ' The thermistor is read as a 2-wire resistance, so the 2-wire path is closed
            ' again.
            switch.Route.Close("3005,3911")

            ' -----------------------------------------------------------------------------------
            ' Connect the multimeter to the Resistor Thermistor terminals
            ' Configure the multimeter for Thermistor measurement
            ' -----------------------------------------------------------------------------------

            ' perform a thermistor measurement at 10 KOhm
            Dim myTempReading As Double
            ' Measure is given the thermistor type and resolution directly, so no
            ' MeasurementFunction is set before this call.
            myTempReading = dmm.Temperature.Thermistor.Measure(Agilent.Agilent34410.Interop.Agilent34410ThermistorTypeEnum.Agilent34410ThermistorType10KOhm, Agilent.Agilent34410.Interop.Agilent34410ResolutionEnum.Agilent34410ResolutionFivePointFivePOSITIONDigits)
            Console.WriteLine("10 KOhm Thermistor measurement: {0} degrees C", myTempReading)

            ' Disconnect from the Thermistor
            ' open previously closed switch path
            switch.Route.Open("3005,3911")

        Catch ex As Exception
            ' Any failure skips the remaining steps. Execution then continues to the Close
            ' calls below.
            Console.WriteLine(ex.Message)
        End Try

        ' always close the instruments
        dmm.Close()
        ' Close is outside the Try, so it runs whether or not a measurement step threw.
        switch.Close()

        ' exit
        Console.WriteLine("Done - Press Enter to Exit")
        ' Waiting for Enter keeps the console window open so the printed readings can be read.
        Console.ReadLine()

    End Sub

End Module
