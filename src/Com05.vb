''' <summary>
''' ini ファイルとファイルの確認（Windows API を使わない）
''' </summary>
Public Module Com05

    ''' <summary>
    ''' ini ファイルから1つのキーを読む
    ''' </summary>
    ''' <returns>0=読めた（キーが無いときは PO_Value が ""）、0以外=ファイルが読めない</returns>
    Public Function Com05_IniGet(ByVal PI_Path As String, ByVal PI_Section As String, ByVal PI_Key As String,
                                 ByRef PO_Value As String) As Integer
        ' The value is cleared first, so a missing key, a missing section or an unreadable file
        ' all leave "".
        PO_Value = ""
        Try
            Dim strSection As String = ""
            ' The whole file is read at once; a missing or locked file throws and the function
            ' returns -1.
            For Each strLine As String In File.ReadAllLines(PI_Path)
                Dim strWk As String = strLine.Trim
                If strWk.StartsWith("[") And strWk.EndsWith("]") Then
                    ' Header names are trimmed inside the brackets and compared
                    ' case-insensitively, so "[ DB ]" matches the section "DB".
                    strSection = strWk.Substring(1, strWk.Length - 2).Trim
                ElseIf String.Equals(strSection, PI_Section, StringComparison.OrdinalIgnoreCase) And strWk.Contains("=") Then
                    ' Only the first "=" separates key from value, so a value may contain "=". For
                    ' example, "Password = a=b" gives key "Password" and value "a=b".
                    Dim intPos As Integer = strWk.IndexOf("="c)
                    If String.Equals(strWk.Substring(0, intPos).Trim, PI_Key, StringComparison.OrdinalIgnoreCase) Then
                        PO_Value = strWk.Substring(intPos + 1).Trim
                        ' The first match wins, so a repeated key, or the same section appearing
                        ' again later in the file, is ignored.
                        Return 0
                    End If
                End If
            Next
            ' Reaching the end without a match is still success, with PO_Value "".
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' ini ファイルに1つのキーを書く。キーがあれば置き換え、ファイルやセクションが無ければ作る
    ''' </summary>
    ''' <returns>0=書けた、0以外=失敗</returns>
    Public Function Com05_IniSet(ByVal PI_Path As String, ByVal PI_Section As String, ByVal PI_Key As String,
                                 ByVal PI_Value As String) As Integer
        Try
            Dim lstLines As New List(Of String)
            If File.Exists(PI_Path) Then
                lstLines.AddRange(File.ReadAllLines(PI_Path))
            End If

            Dim strNew As String = PI_Key & "=" & PI_Value
            ' blnInSection is True while lines of the target section are being scanned.
            ' intSectionEnd is the index just after that section's last non-blank line, and stays
            ' -1 until the section is found.
            Dim blnInSection As Boolean = False
            Dim intSectionEnd As Integer = -1
            For i As Integer = 0 To lstLines.Count - 1
                Dim strWk As String = lstLines(i).Trim
                If strWk.StartsWith("[") And strWk.EndsWith("]") Then
                    ' The next header ends the target section, so only its first occurrence is
                    ' searched for the key.
                    If blnInSection Then Exit For
                    blnInSection = String.Equals(strWk.Substring(1, strWk.Length - 2).Trim, PI_Section, StringComparison.OrdinalIgnoreCase)
                    If blnInSection Then intSectionEnd = i + 1
                ElseIf blnInSection Then
                    ' AndAlso is required here, because without "=" IndexOf returns -1 and
                    ' Substring would throw.
                    If strWk.Contains("=") AndAlso
                       String.Equals(strWk.Substring(0, strWk.IndexOf("="c)).Trim, PI_Key, StringComparison.OrdinalIgnoreCase) Then
                        lstLines(i) = strNew
                        File.WriteAllLines(PI_Path, lstLines)
                        Return 0
                    End If
                    ' Blank lines do not move the insert point, so a new key goes right after the
                    ' last entry rather than after blank lines before the next header.
                    If strWk <> "" Then intSectionEnd = i + 1
                End If
            Next

            ' When the section is not found, including when the file is missing or empty, a new
            ' header and the key are appended at the end of the file.
            If intSectionEnd < 0 Then
                lstLines.Add("[" & PI_Section & "]")
                lstLines.Add(strNew)
            Else
                ' For example, with lines {"[A]","x=1","","[B]"} and key y in section A,
                ' intSectionEnd is 2, which gives {"[A]","x=1","y=…","","[B]"}.
                lstLines.Insert(intSectionEnd, strNew)
            End If
            File.WriteAllLines(PI_Path, lstLines)
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' ファイルがあるか
    ''' </summary>
    ''' <param name="PI_Reserve">予備（呼び出し側の形に合わせたもの。使わない）</param>
    ''' <returns>0=ある、0以外=無い</returns>
    Public Function Com05_CheckFileExist(ByVal PI_Path As String, ByVal PI_Reserve As Boolean) As Integer
        ' PI_Reserve has no effect on the result.
        Return If(File.Exists(PI_Path), 0, -1)
    End Function

End Module
