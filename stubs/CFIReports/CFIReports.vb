' Stand-in for the analysis generator programs of an analysis project (outside programs that can't
' be had). AnalysisRun.Evaluate starts each generator as "<generator> <CFIDataPath>RunCFI.txt"
' and waits for it. This one reads the run folder named in RunCFI.txt, the plot file
' (CFIAnalysisRun.plt) and the parameter file (CFIAnalysisRun.txt) that Evaluate writes there, and
' writes a report computed from them into the run folder as CFIReports.PRT.
Module CFIReports

    Private Const LABEL_WIDTH As Integer = 20

    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: CFIReports <RunCFI.txt>")
            Return 2
        End If
        Try
            ' RunCFI.txt holds the run folder, ending with a separator.
            Dim runFolder As String = File.ReadAllLines(args(0)).First(Function(l) l.Trim <> String.Empty).Trim
            Dim parameters = ReadParameters(Path.Combine(runFolder, "CFIAnalysisRun.txt"))
            Dim plots = File.ReadAllLines(Path.Combine(runFolder, "CFIAnalysisRun.plt")).Where(Function(l) l.Trim <> String.Empty).Select(Function(l) CInt(l.Trim)).ToList
            WriteReport(Path.Combine(runFolder, "CFIReports.PRT"), parameters, plots)
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("CFIReports: " & ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Each line is a label padded to 20 characters and its value; labels may repeat (Project Sort).
    ''' </summary>
    Private Function ReadParameters(file As String) As List(Of KeyValuePair(Of String, String))
        Dim parameters As New List(Of KeyValuePair(Of String, String))
        For Each line In IO.File.ReadAllLines(file)
            If line.Length > LABEL_WIDTH Then
                parameters.Add(New KeyValuePair(Of String, String)(line.Substring(0, LABEL_WIDTH).Trim, line.Substring(LABEL_WIDTH).Trim))
            End If
        Next
        Return parameters
    End Function

    Private Function Value(parameters As List(Of KeyValuePair(Of String, String)), label As String) As String
        Return parameters.Where(Function(p) p.Key = label).Select(Function(p) p.Value).FirstOrDefault
    End Function

    Private Sub WriteReport(file As String, parameters As List(Of KeyValuePair(Of String, String)), plots As List(Of Integer))
        ' "Mes Periods" is the count, a comma and the years; "DBH class limit" the five class maxima.
        Dim periods = Value(parameters, "Mes Periods").Split(","c)
        Dim years = If(periods.Length > 1, periods(1).Split({" "c}, StringSplitOptions.RemoveEmptyEntries), New String() {})
        Dim limits = Value(parameters, "DBH class limit").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Take(5).Select(Function(l) CInt(l)).ToArray
        Dim classNames = {"Seedling", "Sapling", "Pole timber", "Small saw", "Large saw"}
        Dim plotAcres As Double = Double.Parse(Value(parameters, "Plot Acres"), CultureInfo.InvariantCulture)
        Dim sorts = parameters.Where(Function(p) p.Key = "Project Sort" AndAlso p.Value <> "{End}").Select(Function(p) p.Value).ToList
        Dim option1 = Value(parameters, "Report Option").Split(" "c)(0)

        Using writer As New StreamWriter(file, False)
            writer.WriteLine("CFI ANALYSIS REPORT")
            writer.WriteLine(New String("="c, 60))
            writer.WriteLine("Run                 " & Value(parameters, "Project Name"))
            writer.WriteLine("Description         " & Value(parameters, "Project Description"))
            writer.WriteLine("Reservation         " & Value(parameters, "Reservation"))
            writer.WriteLine("Data file           " & Value(parameters, "Datafile Name") & " (reference " & Value(parameters, "Datafile Ref Name") & ")")
            writer.WriteLine("Measurement periods " & years.Length & ": " & String.Join(", ", years))
            writer.WriteLine()
            writer.WriteLine("PLOTS")
            writer.WriteLine("Plots in run        " & plots.Count)
            writer.WriteLine("Plot numbers        " & String.Join(" ", plots))
            writer.WriteLine("Plot acres          " & plotAcres.ToString("F2", CultureInfo.InvariantCulture))
            writer.WriteLine("Acres per plot      " & If(plots.Count = 0, 0.0, plotAcres / plots.Count).ToString("F2", CultureInfo.InvariantCulture))
            writer.WriteLine()
            writer.WriteLine("PLOT SORTS          " & sorts.Count)
            For i As Integer = 0 To sorts.Count - 1
                writer.WriteLine(String.Format("{0,4}  {1}", i + 1, sorts(i)))
            Next
            writer.WriteLine()
            writer.WriteLine("DBH CLASSES (inches)")
            Dim lower As Integer = 0
            For i As Integer = 0 To limits.Length - 1
                writer.WriteLine(String.Format("{0,-12}{1,6} - {2,3}", classNames(i), lower, limits(i)))
                lower = limits(i)
            Next
            writer.WriteLine()
            writer.WriteLine("Volume              " & If(Value(parameters, "Volume selection") = "1", "Gross", "Net"))
            writer.WriteLine("Report              " & If(option1 = "1", "Summary", "By species"))
            writer.WriteLine(New String("-"c, 60))
            writer.WriteLine(Value(parameters, "Footnote1:"))
            writer.WriteLine(Value(parameters, "Footnote2:"))
        End Using
    End Sub

End Module
