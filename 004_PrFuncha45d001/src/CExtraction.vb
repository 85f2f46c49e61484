''' <summary>
''' Looks up translated display strings in per-language XML files under the application's XMLData
''' folder, and builds, parses and filters value lists of the form "value:name;value:name", where an
''' entry may carry a third bitmap part. The two environment-based GetTranslatedString overloads
''' build a path from the app path and delegate to the file-name overload, which picks the language
''' file. GetValueList reads the data model and translates '$'-prefixed names through that same
''' overload. ValueListToArray splits a list for GetNameTextFromValueList, and
''' ReduceValueListToRange filters a list by a range expression.
''' </summary>
Public Class CExtraction


    ''' <summary>
    ''' Reads the file base name from argument 0 and the id from argument 1, then overwrites
    ''' argument 1 with the translation; returns True only when the result is not empty.
    ''' </summary>
    Friend Shared Function GetTranslatedString(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean
        'Gets a translated string from a XML-file
        Try
            Dim l_FileName As String = a_env.AppPath + "\XMLData\" + a_args(0).Value
            a_args(1).Value = GetTranslatedString(l_FileName, a_args(1).Value, a_env.Language)
            ' An entry whose text is empty is reported as a failure, the same as a missing id or
            ' file.
            If (a_args(1).Value = "") Then Return False
            Return True
        Catch ex As Exception
            ' On any exception argument 1 is cleared, so the caller does not keep the untranslated
            ' id.
            a_args(1).Value = ""
            Return False
        End Try
    End Function

    Friend Shared Function GetTranslatedString(ByVal a_FileName As String, ByVal a_id As String, ByVal a_lng As String) As String
        'Gets a translated string from a XML-file
        Dim ds As New IXRIRIO.TurboDataSet.CTurboDataSet
        Dim dt As IXRIRIO.TurboDataSet.CTurboDataTable
        Dim row As Integer
        Try
            ' Example: base "...\XMLData\Texts" with language "xx" tries "Texts_xx.xml" and falls
            ' back to "Texts_eng.xml" when that file does not exist; the fallback's existence is
            ' not checked, so a missing English file ends in the catch and returns an empty
            ' string.
            a_lng &= ".xml"
            If (IO.File.Exists(a_FileName + "_" + a_lng)) Then
                a_FileName = a_FileName + "_" + a_lng
            Else
                a_FileName += "_eng.xml"
            End If
            ds.readXml(a_FileName)
            dt = ds.getTable(0)
            ' Every '$' is stripped from the id before it is matched against column 0 of the first
            ' table; a negative index means no match.
            row = dt.findRowIndex(0, a_id.Replace("$", ""))
            If (row >= 0) Then
                Return dt.getItem("Name", row)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the text directly rather than through the arguments, with an empty string for any
    ''' failure.
    ''' </summary>
    Friend Shared Function GetTranslatedString(ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal a_FileName As String, ByVal a_key As String) As String
        Dim l_FileName As String = a_env.AppPath + "\XMLData\" + a_FileName
        Dim l_str As String = GetTranslatedString(l_FileName, a_key, a_env.Language)
        Return l_str
    End Function

    Friend Shared Function GetValueList(ByVal a_TableName As String, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As String
        Dim l_Vlist As String = String.Empty
        Try
            Dim l_dataModelName As String = a_env.AppPath + "\XMLData\DTMDataModel.xml"
            Dim ds As New IXRIRIO.TurboDataSet.CTurboDataSet
            Dim dt As IXRIRIO.TurboDataSet.CTurboDataTable
            Dim l_transFileName As String
            Dim l_columnName As String
            Dim l_columnValue As String
            Dim l_BitMapPath As String

            If (IO.File.Exists(l_dataModelName)) Then
                ds.readXml(l_dataModelName)
            Else
                a_env.ShowMessage("DataModel.xml not found!", "Error in Function JaldetoLib.CFunctionCalls.GetValueList", _
                 MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return String.Empty
            End If

            dt = ds.getTable(a_TableName)
            l_transFileName = a_env.AppPath + "\XMLData\DTMDataModel"
            Dim hasBitMap As Boolean = dt.containsColumn("BitMap")

            ' Each row adds "Value:Name;" or, when the table has a BitMap column,
            ' "Value:Name:BitMap;". Example: rows (1, "$Off") and (2, "On") give "1:<translated
            ' Off>;2:On" once the trailing separator is removed.
            For i As Integer = 0 To dt.getRowCount - 1
                l_columnValue = dt.getItem("Value", i)
                l_columnName = dt.getItem("Name", i).ToString
                If l_columnName.StartsWith("$") Then
                    ' Names starting with '$' are keys into DTMDataModel_<language>.xml; a key
                    ' that is not found gives an empty name rather than the key.
                    l_columnName = GetTranslatedString(l_transFileName, l_columnName.Replace("$", ""), a_env.Language)
                End If
                If (hasBitMap) Then
                    l_BitMapPath = dt.getItem("BitMap", i)
                    l_Vlist &= l_columnValue & ":" & l_columnName & ":" & l_BitMapPath & ";"
                Else
                    l_Vlist &= l_columnValue & ":" & l_columnName & ";"
                End If
            Next
            ' Drops the final ';'. For a table with no rows the list is empty, Remove throws, and
            ' the catch shows the message and returns an empty string.
            l_Vlist = l_Vlist.Remove(l_Vlist.Length - 1, 1)
            Return l_Vlist
        Catch ex As Exception
            a_env.ShowMessage(ex.Message, ex.Source, MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Splits on ';' then on ':', so each ArrayList entry is a String() holding one element's parts
    ''' in order; parts are neither trimmed nor checked.
    ''' </summary>
    Friend Shared Function ValueListToArray(ByVal a_VList As String) As ArrayList
        Dim LListArray As New ArrayList
        Try
            Dim elements() As String
            Dim items() As String
            elements = Split(a_VList, ";")
            For i As Integer = 0 To elements.Length - 1
                items = Split(elements(i), ":")
                LListArray.Add(items)
            Next
        Catch ex As Exception
            'nothing to do
        End Try
        Return LListArray
    End Function

    ''' <summary>
    ''' Returns the name part of the first entry whose value part equals Value as an exact string;
    ''' no match, or a matching entry with no ':' part, gives an empty string.
    ''' </summary>
    Friend Shared Function GetNameTextFromValueList(ByVal a_VList As String, ByVal Value As String) As String
        Try
            Dim LList As ArrayList = ValueListToArray(a_VList)
            Dim itemArray(2) As String
            For i As Integer = 0 To LList.Count - 1
                itemArray = CType(LList(i), String())
                If itemArray(0) = Value Then
                    Return itemArray(1)
                End If
            Next
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' a_Range is a comma-separated list of single values and low..high spans; an empty range
    ''' returns the list unchanged.
    ''' </summary>
    Friend Shared Function ReduceValueListToRange(ByVal a_VList As String, ByVal a_Range As String) As String
        Dim Range() As String
        Dim inner() As String
        Dim str_array As New ArrayList
        Dim vlist_reduced As String = ""
        Dim x As Integer
        Dim lowLevel As Integer
        Dim highLevel As Integer
        Try
            If (a_Range = "") Then
                Return (a_VList)
            End If
            Range = Split(a_Range, ",")
            For i = 0 To Range.Length - 1
                inner = Split(Range(i), "..")
                If (inner.Length = 2) Then
                    lowLevel = CInt(inner(0))
                    highLevel = CInt(inner(1))
                    ' A span expands to every integer between its bounds as text, so "1..3,7"
                    ' allows "1", "2", "3" and "7". A span whose low bound is above its high bound
                    ' adds nothing, and a non-numeric bound makes CInt throw, which returns an
                    ' empty string.
                    For x = lowLevel To highLevel
                        str_array.Add(CStr(x))
                    Next
                Else
                    str_array.Add(inner(0))
                End If
            Next
            Range = Split(a_VList, ";")
            For i = 0 To Range.Length - 1
                inner = Split(Range(i), ":")
                ' The comparison is textual, so a list value "01" does not match an allowed "1".
                ' Example: "1:A;2:B;5:C;7:D" with "1..3,7" gives "1:A;2:B;7:D".
                If (str_array.Contains(inner(0))) Then
                    vlist_reduced &= Range(i) & ";"
                End If
            Next
            ' When nothing matches, the reduced list is empty, Remove throws, and the catch
            ' returns an empty string.
            Return vlist_reduced.Remove(vlist_reduced.Length - 1, 1)
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
