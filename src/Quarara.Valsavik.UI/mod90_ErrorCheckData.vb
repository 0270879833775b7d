' Applies the project's field error-check rules to one tree and writes a report line for each rule
' the tree breaks. ErrorCheckData_Main reads every rule flagged for the project in Error_Number
' order. For each rule it pulls up to two values, either from the tree record or from the tree's
' measurement at the given index, and passes each value with its comparator and value list to
' CheckValue. A rule reads as "when condition 1 holds, condition 2 must hold too": condition 2 is
' tested only after condition 1 passes, and a line is reported only when condition 2 then fails.
' Nothing is kept between calls, and each call opens its own connection.
Imports System.Data.OleDb
Imports System.Math
Imports System.Environment
Imports System.DateTime
Imports Quarara.Business.Valsavik.Inventory

Public Module mod90_ErrorCheckData
    ''' <summary>
    ''' Main ErrorCheckData routine
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <param name="aplot"></param>
    ''' <param name="atree"></param>
    ''' <param name="intCurrentMeas"></param>
    ''' <param name="whichStatus"></param>
    ''' <param name="whichCalc"></param>
    ''' <param name="TreeMerchSpecs"></param>
    ''' <param name="report"></param>
    ''' <remarks></remarks>
    Public Sub ErrorCheckData_Main(ByVal controller As Quarara.Core.UI.IModuleController, ByVal aplot As Quarara.Business.Valsavik.Inventory.IPlot, ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal intCurrentMeas As Integer, ByVal whichStatus As Quarara.Business.Valsavik.Inventory.TreeTrackingType, ByVal whichCalc As String, ByVal TreeMerchSpecs As Quarara.Valsavik.UI.SpeciesMerchSpecs, ByRef report As Quarara.Valsavik.UI.VALSAVIKTextReport)

        ' Rule columns left empty are replaced below with the placeholder "XX", or "No Message"
        ' for the message. An empty comparator therefore reaches the Case Else of CheckValue and
        ' gives False. In condition 1 that means the rule never reports; in condition 2 it means
        ' the rule reports every tree for which condition 1 holds.
        Dim strErrNumber, strPeriodList, strCheck1Table, strCheckField1, strCheck1Ops, strCheck1Value, strCheck1Value2 As String
        Dim strCheck2Table, strCheck2Field, strCheck2Ops, strMessage As String
        Dim strCheck1Val, strCheck2Val As String
        Dim blnValuesValid1, blnValuesValid2 As Boolean

        ' These two values are cleared again for each rule. A rule whose table matches
        ' neither branch, or whose field is absent, has an empty value.
        strCheck1Val = Nothing
        strCheck2Val = Nothing

        ' The connection string is read through a direct cast, so the controller must be a
        ' VALSAVIKController; any other IModuleController makes CType throw InvalidCastException.
        Using cn As New OleDbConnection(CType(controller, VALSAVIKController).DBConnectionString)
            cn.Open()
            ' set up command object
            Using cmd As OleDbCommand = cn.CreateCommand()
                cmd.CommandType = CommandType.Text

                ' Only rules with Project_Check set to Yes are read, and sorting on Error_Number
                ' fixes the order in which violations appear in the report for a tree.
                cmd.CommandText = "SELECT        tblFieldErrorChecks.Error_Number, " &
"            tblFieldErrorChecks.Project_Check, " &
"            tblFieldErrorChecks.Period_List, " &
"            tblFieldErrorChecks.CheckTableName1, " &
"            tblFieldErrorChecks.CheckFieldName1, " &
"            tblFieldErrorChecks.CheckComparator1, " &
"            tblFieldErrorChecks.CheckValueList1, " &
"            tblFieldErrorChecks.CheckTableName2, " &
"            tblFieldErrorChecks.CheckFieldName2, " &
"            tblFieldErrorChecks.CheckComparator2, " &
"            tblFieldErrorChecks.CheckValueList2, " &
"            tblFieldErrorChecks.Error_Message " &
"     FROM(tblFieldErrorChecks)  Where  Project_Check = Yes ORDER BY tblFieldErrorChecks.Error_Number;"

                Using reader As OleDbDataReader = cmd.ExecuteReader()
                    If reader.HasRows Then
                        Do While reader.Read()
                            strCheck1Val = String.Empty
                            strCheck2Val = String.Empty
                            ' Check the Error Number 

                            If Not String.IsNullOrEmpty(reader("Error_Number").ToString) Then
                                strErrNumber = reader("Error_Number")
                            Else
                                strErrNumber = reader("Error_Number")
                            End If

                            'Check the period list
                            If Not String.IsNullOrEmpty(reader("Period_List").ToString) Then
                                strPeriodList = reader("Period_List")
                            Else
                                strPeriodList = reader("Error_Number")
                            End If

                            '  Check the first table 
                            If Not String.IsNullOrEmpty(reader("CheckTableName1").ToString) Then
                                strCheck1Table = reader("CheckTableName1")
                            Else
                                strCheck1Table = "XX"
                            End If
                            ' Check the first field
                            If Not String.IsNullOrEmpty(reader("CheckFieldName1").ToString) Then
                                strCheckField1 = reader("CheckFieldName1")
                            Else
                                strCheckField1 = "XX"
                            End If
                            ' Check the comparator
                            If Not String.IsNullOrEmpty(reader("CheckComparator1").ToString) Then
                                strCheck1Ops = reader("CheckComparator1")
                            Else
                                strCheck1Ops = "XX"
                            End If
                            ' Check the value 1
                            If Not String.IsNullOrEmpty(reader("CheckValueList1").ToString) Then
                                strCheck1Value = reader("CheckValueList1")
                            Else
                                strCheck1Value = "XX"
                            End If

                            '  Check the second table 
                            If Not String.IsNullOrEmpty(reader("CheckTableName2").ToString) Then
                                strCheck2Table = reader("CheckTableName2")
                            Else
                                strCheck2Table = "XX"
                            End If
                            ' Check the second field
                            If Not String.IsNullOrEmpty(reader("CheckFieldName2").ToString) Then
                                strCheck2Field = reader("CheckFieldName2")
                            Else
                                strCheck2Field = "XX"
                            End If
                            ' Check the comparator
                            If Not String.IsNullOrEmpty(reader("CheckComparator2").ToString) Then
                                strCheck2Ops = reader("CheckComparator2")
                            Else
                                strCheck2Ops = "XX"
                            End If
                            ' Check the value 2
                            If Not String.IsNullOrEmpty(reader("CheckValueList2").ToString) Then
                                strCheck1Value2 = reader("CheckValueList2")
                            Else
                                strCheck1Value2 = "XX"
                            End If
                            ' Check the Message
                            If Not String.IsNullOrEmpty(reader("Error_Message").ToString) Then
                                strMessage = reader("Error_Message")
                            Else
                                strMessage = "No Message"
                            End If

                            ' get the first data value
                            If UCase(strCheck1Table) = "TBLTREE" Then
                                Dim strField = strCheckField1
                                Select Case strField
                                    Case "Tree_Number"
                                        strCheck1Val = atree.TreeNumber.ToString
                                    Case "Species_Code"
                                        strCheck1Val = atree.SpeciesCode.ToString
                                    Case Else
                                        strCheck1Val = "ERR"
                                End Select
                            ElseIf UCase(strCheck1Table) = "TBLTREEMEASUREMENTS" Or UCase(strCheck1Table) = "TBLTREEMEASUREMENTSPROJECT" Then
                                ' Measurement-table fields are looked up by key in the measurement
                                ' at index intCurrentMeas. The ContainsKey guard leaves the value
                                ' empty when the field is not among that measurement's keys.
                                If atree.Measurements.Item(intCurrentMeas).ContainsKey(strCheckField1) Then
                                    strCheck1Val = atree.Measurements.Item(intCurrentMeas).Item(strCheckField1)
                                End If
                                'check the second value
                            End If
                            ' The second value is resolved by the same rules as the first but
                            ' independently of it, so the two conditions of one rule may read from
                            ' different tables.
                            If UCase(strCheck2Table) = "TBLTREE" Then
                                Dim sfield = strCheck2Field
                                Select Case sfield
                                    Case "Tree_Number"
                                        strCheck2Val = atree.TreeNumber.ToString
                                    Case "Species_Code"
                                        strCheck2Val = atree.SpeciesCode.ToString
                                    Case Else
                                        strCheck2Val = "ERR"
                                End Select
                            ElseIf UCase(strCheck2Table) = "TBLTREEMEASUREMENTS" Or UCase(strCheck2Table) = "TBLTREEMEASUREMENTSPROJECT" Then
                                If atree.Measurements.Item(intCurrentMeas).ContainsKey(strCheck2Field) Then
                                    strCheck2Val = atree.Measurements.Item(intCurrentMeas).Item(strCheck2Field)
                                End If
                            End If

                            ' blnValuesValid1 is declared outside the loop, but CheckValue assigns
                            ' it on every path, so no result from the previous rule carries into
                            ' this test.
                            CheckValue(atree, strCheck1Val, strCheck1Table, strCheckField1, strCheck1Ops, strCheck1Value, blnValuesValid1)

                            ' When condition 1 is false the rule does not apply to this tree, and
                            ' nothing is reported whatever condition 2 would give.
                            If blnValuesValid1 Then
                                CheckValue(atree, strCheck2Val, strCheck2Table, strCheck2Field, strCheck2Ops, strCheck1Value2, blnValuesValid2)


                                If blnValuesValid1 And blnValuesValid2 Then
                                    'No flag
                                Else
                                    ' Both resolved values are printed. An empty value shows
                                    ' nothing after the equals sign, and "ERR" shows when the rule
                                    ' named a tree field other than the two supported ones.
                                    report.WriteLine(" Plot: " & atree.PlotNumber.ToString & " Tree:" & atree.TreeNumber.ToString & " Err Number:" & strErrNumber & " " & strMessage & " Value 1=" & strCheck1Val.ToString & " Value 2=" & strCheck2Val.ToString)
                                End If

                            End If

                        Loop
                    End If
                End Using
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Each operator compares FieldValue with strCheckValues as strings, except that the ordering
    ''' operators compare numbers when both values are numeric.
    ''' </summary>
    Public Sub CheckValue(ByVal atree As Quarara.Business.Valsavik.Inventory.ITree, ByVal FieldValue As String, ByVal strTableName As String, ByVal strFieldName As String, ByVal strCheckOperand As String, ByVal strCheckValues As String, ByRef blnCheckTrue As Boolean)

        ' Both strings must pass IsNumeric for a numeric comparison. For example, FieldValue "9"
        ' against "10" with LT gives True as numbers, whereas as text "9" sorts after "10" and
        ' would give False. An empty FieldValue is not numeric, so it is compared as text.
        Dim blnNumeric As Boolean = IsNumeric(FieldValue) AndAlso IsNumeric(strCheckValues)
        Select Case strCheckOperand
            Case "EqualTo", "EQ"
                ' Equality is plain string equality, so "5" and "5.0" do not match even though
                ' both are numeric.
                If FieldValue = strCheckValues Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "NotEqualTo", "NE"
                If FieldValue <> strCheckValues Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "GreaterThan", "GT"
                If If(blnNumeric, CDbl(FieldValue) > CDbl(strCheckValues), FieldValue > strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "LessThan", "LT"
                If If(blnNumeric, CDbl(FieldValue) < CDbl(strCheckValues), FieldValue < strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "GreaterThanOrEqualTo", "GE"
                If If(blnNumeric, CDbl(FieldValue) >= CDbl(strCheckValues), FieldValue >= strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "LessThanOrEqualTo", "LE"
                If If(blnNumeric, CDbl(FieldValue) <= CDbl(strCheckValues), FieldValue <= strCheckValues) Then
                    blnCheckTrue = True
                Else
                    blnCheckTrue = False
                End If
            Case "InList"
                ' InList entries are separated by spaces, so "A B C" with FieldValue "B" gives
                ' True. A comma-separated list here is read as a single entry.
                Dim valueArray() As String = Split(strCheckValues, " ")
                Dim i As Integer
                Dim n As Integer = valueArray.Length - 1
                blnCheckTrue = False
                For i = 0 To n
                    If FieldValue = valueArray(i) Then
                        blnCheckTrue = True
                        Exit For
                    End If
                Next
            Case "NotInList"
                ' NotInList splits on commas instead: "A,B" gives True for FieldValue "C" and
                ' False for "B". Entries are not trimmed, so in "A, B" the second entry is " B",
                ' and a FieldValue of "B" is not found in it.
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
            ' An unrecognised comparator, including the "XX" placeholder, sets the flag to False.
            Case Else
                blnCheckTrue = False

        End Select

    End Sub


End Module
