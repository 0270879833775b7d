' Chooses the regression coefficients that apply to a tree by testing each candidate equation's
' criteria against plot and tree data. GetRegressionCoeffients looks up candidate regressions by
' species, data item and equation-name pattern. For each candidate in turn it calls
' CheckCriteriaTreeLevel_Main, which reads that regression's criteria rows and evaluates each one
' with CheckCriteriaValue against a plot, plot-measurement, tree or tree-calculation value. The
' first candidate whose criteria all pass supplies its coefficients through the ByRef arguments,
' which, together with the report, are the only way results flow back. The two query methods each
' open their own connection, so the criteria query runs on a second connection while the candidate
' reader is still open.
Imports System.Data.OleDb
Imports System.Math
Imports System.Environment
Imports System.DateTime
Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik

Public Module mod91_ProcessRegressions

    ''' <summary>
    ''' blnCheckTrue ends True only if some candidate passed. When candidates exist but none pass,
    ''' blnCheckTrue holds whatever the last criteria check left, and the coefficients keep the
    ''' values the caller passed in. When no candidate row exists at all, an error is written to the
    ''' report and neither blnCheckTrue nor the coefficients are touched.
    ''' </summary>
    Public Sub GetRegressionCoeffients(ByVal controller As Quarara.Core.UI.IModuleController, ByVal Species As String, ByVal imeas As Integer, ByRef blnCheckTrue As Boolean, ByVal DataItem As String, ByVal EquationName As String, ByVal aPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal aTree As Quarara.Business.Valsavik.Inventory.ITree, ByVal TreeMerchSpecs As Quarara.Valsavik.UI.SpeciesMerchSpecs, ByRef report As Quarara.Valsavik.UI.VALSAVIKTextReport, ByRef CoeffA As Double, ByRef CoeffB As Double, ByRef CoeffC As Double, ByRef CoeffD As Double, ByRef DefaultValue As Single)
        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            ' set up command object
            Using cmd As OleDbCommand = cn.CreateCommand()
                cmd.CommandType = CommandType.Text
                ' OleDb binds the ? placeholders by position, not by the @ names, so the three
                ' parameters must stay in the order species, data item, equation name. The
                ' equation name feeds a Like, so it may hold wildcards that match several
                ' equations. There is no ORDER BY, so which of several passing candidates is taken
                ' depends on the order in which the provider returns the rows.
                cmd.CommandText = "SELECT SpeciesRegressions.RegressionID, " &
                       "       SpeciesRegressions.SpeciesCode as SpeciesCode, " &
                       "        SpeciesRegressions.DataItem as Data_Item, " &
                        "        SpeciesRegressions.EqnDescription as Eqn_Description, " &
                       "        SpeciesRegressions.CoefficientA as Regression_CoeffA, " &
                       "        SpeciesRegressions.CoefficientB as Regression_CoeffB, " &
                       "        SpeciesRegressions.CoefficientC as Regression_CoeffC, " &
                       "        SpeciesRegressions.CoefficientD as Regression_CoeffD, " &
                       "        SpeciesRegressions.DefaultValue as Default_Value " &
                       " FROM   SpeciesRegressions WHERE  SpeciesRegressions.SpeciesCode= ? AND " &
                       "       SpeciesRegressions.DataItem= ? AND " &
                       "       SpeciesRegressions.EqnDescription Like ?;"
                ' A Nothing argument is sent as an empty string, so every placeholder receives a
                ' value.
                cmd.Parameters.AddWithValue("@Species", If(Species, String.Empty))
                cmd.Parameters.AddWithValue("@DataItem", If(DataItem, String.Empty))
                cmd.Parameters.AddWithValue("@EquationName", If(EquationName, String.Empty))

                Using reader As OleDbDataReader = cmd.ExecuteReader()
                    If reader.HasRows Then
                        Do While reader.Read()
                            ' Each candidate's criteria are found by this row's RegressionID, and
                            ' the loop stops at the first candidate for which blnCheckTrue comes
                            ' back True.
                            CheckCriteriaTreeLevel_Main(controller, "Regressions", reader.GetGuid(reader.GetOrdinal("RegressionID")), aPlot, aTree, imeas, TreeMerchSpecs, blnCheckTrue, report)
                            If blnCheckTrue Then
                                If Not reader.IsDBNull(reader.GetOrdinal("Eqn_Description")) Then
                                    EquationName = reader.GetString(reader.GetOrdinal("Eqn_Description"))
                                End If
                                If Not reader.IsDBNull(reader.GetOrdinal("Regression_CoeffA")) Then
                                    CoeffA = reader.GetDouble(reader.GetOrdinal("Regression_CoeffA"))
                                Else
                                    ' A null CoeffA comes back as -999.0, but a null B, C, D or
                                    ' default value leaves the caller's value in place. A caller
                                    ' can therefore tell a missing A apart from a real zero, but
                                    ' cannot do the same for the other coefficients.
                                    CoeffA = -999.0
                                End If

                                If Not reader.IsDBNull(reader.GetOrdinal("Regression_CoeffB")) Then
                                    CoeffB = reader.GetDouble(reader.GetOrdinal("Regression_CoeffB"))
                                End If
                                If Not reader.IsDBNull(reader.GetOrdinal("Regression_CoeffC")) Then
                                    CoeffC = reader.GetDouble(reader.GetOrdinal("Regression_CoeffC"))
                                End If
                                If Not reader.IsDBNull(reader.GetOrdinal("Regression_CoeffD")) Then
                                    CoeffD = reader.GetDouble(reader.GetOrdinal("Regression_CoeffD"))
                                End If
                                If Not reader.IsDBNull(reader.GetOrdinal("Default_Value")) Then
                                    ' The default value is read with GetValue and converted with
                                    ' CSng rather than through a typed getter, so any numeric
                                    ' column type is turned into a Single.
                                    DefaultValue = CSng(reader.GetValue(reader.GetOrdinal("Default_Value")))
                                End If
                                Exit Do
                            End If
                        Loop
                    Else
                        report.WriteLine("")
                        report.WriteLine("***ERROR**** No regression found")
                        report.WriteLine("")
                    End If
                End Using
            End Using
        End Using
    End Sub

    ''' regressions/volumeequatons/defect/tree record Table
    ''' <summary>
    ''' CheckCriteriaTreeLevel_Main (common routine used by RegressioEq, PointSystem, VolumeEq, Defect and Qualifier codes)
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <param name="WhichCriteria"></param>
    ''' <param name="RecordID"></param>
    ''' <param name="aPlot"></param>
    ''' <param name="atree"></param>
    ''' <param name="imeas"></param>
    ''' <param name="TreeMerchSpecs"></param>
    ''' <param name="blnCheckTrue"></param>
    ''' <param name="report"></param>
    ''' <remarks></remarks>
    Public Sub CheckCriteriaTreeLevel_Main(ByVal controller As Quarara.Core.UI.IModuleController, ByVal WhichCriteria As String, ByVal RecordID As System.Guid, ByVal aPlot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal imeas As Integer, ByVal TreeMerchSpecs As Quarara.Valsavik.UI.SpeciesMerchSpecs, ByRef blnCheckTrue As Boolean, ByRef report As Quarara.Valsavik.UI.VALSAVIKTextReport)
        Dim strCriteriaTableName As String
        Dim strCriteriaFieldName As String
        Dim strRegressionCheckComparator As String
        Dim strRegressionCheckValues As String
        Dim strRegressionCheckValue As String = Nothing
        ' inttestPeriod becomes a zero-based position into the plot's measurement collection,
        ' derived below from the 1-based CheckPeriodNumber.
        Dim inttestPeriod As Integer

        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            ' set up command object
            Using cmd As OleDbCommand = cn.CreateCommand()
                cmd.CommandType = CommandType.Text
                ' The join through AppColumns and AppTables turns each criterion's ColumnID into a
                ' table name and a column name. A criterion whose ColumnID has no matching column
                ' drops out of the inner join. The RegressionID is written into the SQL as a
                ' braced GUID literal, and ordering by RecordNumber fixes the order in which the
                ' criteria are tested.
                cmd.CommandText = "SELECT SpeciesRegressionCriteria.RegressionID, " &
              "       SpeciesRegressionCriteria.SpeciesCode, " &
              "        SpeciesRegressionCriteria.DataItem, " &
              "        SpeciesRegressionCriteria.RecordNumber, " &
              "        AppTables.TableName AS CheckTableName, " &
              "        AppColumns.ColumnName AS CheckFieldName, " &
              "        SpeciesRegressionCriteria.CheckPeriodNumber, " &
              "        SpeciesRegressionCriteria.CheckComparator, " &
              "        SpeciesRegressionCriteria.CheckValueList" &
              " FROM SpeciesRegressionCriteria " &
              "        INNER JOIN (AppTables " &
              "        INNER JOIN AppColumns ON AppTables.ID = AppColumns.TableID) ON SpeciesRegressionCriteria.ColumnID = AppColumns.ID" &
              " WHERE  SpeciesRegressionCriteria.RegressionID = {" & RecordID.ToString & "} ORDER BY SpeciesRegressionCriteria.RecordNumber;"

                Using reader As OleDbDataReader = cmd.ExecuteReader()
                    If reader.HasRows Then
                        Do While reader.Read()
                            strRegressionCheckValue = String.Empty
                            ' Check the table name 
                            If Not String.IsNullOrEmpty(reader("CheckTableName").ToString) Then
                                strCriteriaTableName = reader("CheckTableName")
                            Else
                                strCriteriaTableName = "XX"
                            End If

                            ' Check the field name 
                            If Not String.IsNullOrEmpty(reader("CheckFieldName").ToString) Then
                                strCriteriaFieldName = reader("CheckFieldName")
                            Else
                                strCriteriaFieldName = "XX"
                            End If

                            ' Check the period number
                            If Not String.IsNullOrEmpty(reader("CheckPeriodNumber").ToString) Then
                                ' Stored periods are 1-based and are converted to a 0-based
                                ' position. With current period 4, a stored 2 gives 1, while a
                                ' stored 0, a negative number, 7 or a null all give 3, which is
                                ' the current period.
                                inttestPeriod = reader("CheckPeriodNumber")
                                If inttestPeriod < 1 Then
                                    inttestPeriod = CType(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number - 1
                                ElseIf inttestPeriod > CType(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number Then
                                    inttestPeriod = CType(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number - 1
                                Else
                                    inttestPeriod = inttestPeriod - 1
                                End If
                            Else
                                inttestPeriod = CType(controller, VALSAVIKController).CFIProject.Periods.CurrentMeasurementPeriod.Number - 1
                            End If

                            ' Check the comparator
                            If Not String.IsNullOrEmpty(reader("CheckComparator").ToString) Then
                                strRegressionCheckComparator = reader("CheckComparator")
                            Else
                                strRegressionCheckComparator = "XX"
                            End If

                            ' Check the values 
                            If Not String.IsNullOrEmpty(reader("CheckValueList").ToString) Then
                                strRegressionCheckValues = reader("CheckValueList")
                            Else
                                strRegressionCheckValues = "XX"
                            End If

                            ' get the data value
                            If UCase(strCriteriaTableName) = "PLOTS" Then
                                ' For the plot and tree tables, the column name is used as a
                                ' property name through late-bound CallByName. The AppColumns name
                                ' must therefore match a readable property of the plot or tree
                                ' object, or the call throws. The returned object is converted to
                                ' String on assignment.
                                Dim o As Object = CallByName(aPlot, strCriteriaFieldName, CallType.Get)
                                strRegressionCheckValue = o
                            ElseIf UCase(strCriteriaTableName) = "PLOTMEASUREMENTS" Or UCase(strCriteriaTableName) = "PLOTCUSTOMMEASUREMENTS" Then
                                Dim strevent As SortedDictionary(Of Integer, Dictionary(Of String, String))
                                ' Plot measurements are a SortedDictionary with integer keys, and
                                ' ElementAt picks an entry by position in key order rather than by
                                ' key. inttestPeriod therefore counts entries from the lowest key,
                                ' and a position past the last entry makes ElementAt throw.
                                strevent = CallByName(aPlot, "Measurements", CallType.Get)
                                If strevent.ElementAt(inttestPeriod).Value.ContainsKey(strCriteriaFieldName) Then
                                    strRegressionCheckValue = strevent.ElementAt(inttestPeriod).Value.Item(strCriteriaFieldName)
                                End If
                            ElseIf UCase(strCriteriaTableName) = "TREES" Then
                                Dim o As Object = CallByName(atree, strCriteriaFieldName, CallType.Get)
                                strRegressionCheckValue = o
                            ElseIf UCase(strCriteriaTableName) = "TREEMEASUREMENTS" Or UCase(strCriteriaTableName) = "TREECUSTOMMEASUREMENTS" Then
                                ' Both tree-measurement tables, like the calculation table below,
                                ' are read from CalculatedPeriods at imeas, so the period chosen
                                ' above through inttestPeriod is not used for tree values.
                                strRegressionCheckValue = atree.CalculatedPeriods.Item(imeas).Item(strCriteriaFieldName)
                            ElseIf UCase(strCriteriaTableName) = "TREECALCULATIONS" Then
                                strRegressionCheckValue = atree.CalculatedPeriods.Item(imeas).Item(strCriteriaFieldName)
                            End If
                            ' strRegressionCheckValue is reset for each row; a table name that
                            ' matches no branch compares an empty value.
                            CheckCriteriaValue(strRegressionCheckValue, strCriteriaFieldName, strRegressionCheckComparator, strRegressionCheckValues, blnCheckTrue)
                            ' flag as not valid if any of the criteria match fails
                            If Not blnCheckTrue Then
                                Exit Do
                            End If
                        Loop
                    Else
                        ' no criteria for this equation (valid for all trees of the species)
                        blnCheckTrue = True
                    End If
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' CheckCriteriaValue Function
    ''' </summary>
    ''' <param name="FieldValue"></param>
    ''' <param name="strFieldName"></param>
    ''' <param name="strCheckOperand"></param>
    ''' <param name="strCheckValues"></param>
    ''' <param name="blnCheckTrue"></param>
    ''' <remarks></remarks>
    Public Sub CheckCriteriaValue(ByVal FieldValue As String, ByVal strFieldName As String, ByVal strCheckOperand As String, ByVal strCheckValues As String, ByRef blnCheckTrue As Boolean)

        ' The operator name is upper-cased, so any casing is accepted. Unlike CheckValue in the
        ' error-check module, the ordering operators always convert both sides with CDbl, so a
        ' non-numeric or empty value raises InvalidCastException instead of falling back to a text
        ' comparison.
        Select Case UCase(strCheckOperand)
            Case "EQUALTO", "EQ"
                If FieldValue = strCheckValues Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "NOTEQUALTO", "NE"
                If FieldValue <> strCheckValues Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "GREATERTHAN", "GT"
                If CDbl(FieldValue) > CDbl(strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "LESSTHAN", "LT"
                If CDbl(FieldValue) < CDbl(strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "GREATERTHANOREQUALTO", "GE"
                If CDbl(FieldValue) >= CDbl(strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "LESSTHANOREQUALTO", "LE"
                If CDbl(FieldValue) <= CDbl(strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "INLIST"
                ' Both list operators split on commas and compare each entry exactly. For example,
                ' "10,20,30" with FieldValue "20" gives True for INLIST and False for NOTINLIST,
                ' and any space after a comma becomes part of the next entry.
                Dim valueArray() As String = Split(strCheckValues, ",")
                Dim i As Integer
                Dim n As Integer = valueArray.Length - 1
                blnCheckTrue = False
                For i = 0 To n
                    If FieldValue = valueArray(i) Then
                        blnCheckTrue = True
                        Exit For
                    End If
                Next
            Case "NOTINLIST"
                Dim valueArray() As String = Split(strCheckValues, ",")
                Dim i As Integer
                Dim n As Integer = valueArray.Length - 1
                blnCheckTrue = True
                For i = 0 To n
                    If FieldValue = valueArray(i) Then
                        blnCheckTrue = False
                        Exit For
                    End If
                Next
            ' An unrecognised operator, including the "XX" placeholder used for an empty
            ' comparator, leaves blnCheckTrue unchanged. Such a criterion keeps whatever value the
            ' flag carried in, such as the previous criterion's True or the caller's initial
            ' value.
            Case Else

        End Select

    End Sub
End Module
