''' <summary>
''' ひらがな・カタカナ・記号・漢字の正規表現パターンチェック
''' </summary>
''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
Public Class Hirakana
    ''' <summary>
    ''' The ranges are bare escape fragments with no brackets. The brackets are added by ChkRegexFix
    ''' and ChkRegex.
    ''' </summary>
    Protected UniHiragana As String = "\u3040-\u309F" 'ひらがな
    Protected UniKatakana As String = "\u30A0-\u30FF" 'カタカナ
    Protected UniKigou As String = "\uFF00-\uFFEF"    '全角記号（全角フォーム）
    Protected UniKanji As String = "\u4E00-\u9FBF"    '漢字
    ''' <summary>
    ''' This is overwritten on every IsMatch call, and it holds the length of the latest input.
    ''' </summary>
    Protected intLen As Integer = 0

    ''' <summary>
    ''' 正規表現でパターンチェックを行う関数
    ''' </summary>
    ''' <param name="intPattern">正規表現のパターン[0:ひらがな/1:カタカナ/2:記号/3:漢字]</param>
    ''' <param name="strSearch">パターンチェックする文字列</param>
    ''' <param name="strRegex">追加条件[\[\]-0-9a-zA-Z]</param>
    ''' <param name="intFixation">最大文字数の扱い[0:固定/1:以内]</param>
    ''' <param name="intMaximum">最大文字数</param>
    ''' <param name="intResult">結果[Err0:正常/Err1:振り分けに関する情報/Err4404:パラメータに関する例外(Err44xx)]</param>
    ''' <param name="strMessage">結果報告文(Err44xx)</param>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Public Sub IsMatch(ByVal intPattern As Integer, _
                       ByRef strSearch As String, ByVal strRegex As String, ByVal intFixation As Integer, _
                       ByVal intMaximum As Integer, ByRef intResult As Integer, ByRef strMessage As String)

        Dim strPattern As String = "" '正規表現のパターン[\[\]-0-9a-zA-Z]
        ' Only 0 to 14 have a case in RegexPattern. Any other value would leave strPattern empty,
        ' so it is rejected with 4404 first.
        If 0 <= intPattern Then
            If intPattern < 15 Then
                Call RegexPattern(intPattern, strPattern)
            Else
                intResult = 4404 : strMessage = "正規表現のパターンは[0-14]です。"
                Exit Sub
            End If
        Else
            intResult = 4404 : strMessage = "正規表現のパターンは[0-14]です。"
            Exit Sub
        End If

        ' Len returns 0 for Nothing, so a null input is reported by ChkLen as 4400, the same as an
        ' empty one.
        intLen = Len(strSearch) '検索対象合計数
        ' ChkLen takes intFixation and intMaximum ByRef, so a maximum of 0 comes back as the input
        ' length and the regex steps use that value. For example, "あいう" with maximum 0 is checked
        ' as 3 characters.
        Call ChkLen(intLen, intFixation, intMaximum, intResult, strMessage)
        ' Any nonzero code from ChkLen ends the call here, so no regex step ever runs on input
        ' that failed the length rules.
        If Not intResult = 0 Then
            Exit Sub
        End If

        ' An empty extra condition leaves only the ranges from the chosen pattern.
        If String.IsNullOrEmpty(strRegex) Then
            strRegex = strPattern
        Else
            strRegex = strPattern & "|" & strRegex
        End If

        ' One-character input always takes the fixed-length check for exactly its one character,
        ' whatever intFixation and intMaximum are.
        If intLen = 1 Then
            Call ChkRegexFix(strSearch, strRegex, intLen, intResult, strMessage)
        Else
            If intFixation = 0 Then
                Call ChkRegexFix(strSearch, strRegex, intMaximum, intResult, strMessage)
            Else
                Call ChkRegex(strSearch, strRegex, intMaximum, intResult, strMessage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 正規表現のパターンを選択する
    ''' </summary>
    ''' <param name="intPattern">正規表現のパターン[0:ひらがな/1:カタカナ/2:記号/3:漢字]</param>
    ''' <param name="strPattern">正規表現のパターン[\[\]-0-9a-zA-Z]</param>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Private Sub RegexPattern(ByVal intPattern As Integer, ByRef strPattern As String)
        ' Cases 4 to 14 join the ranges of cases 0 to 3 in the combinations noted beside each one.
        Select Case intPattern
            Case 0 'Hiragana/ひらがなのユニコード 3040-309F
                strPattern = UniHiragana
            Case 1 'Katakana/カタカナのユニコード 30A0-30FF
                strPattern = UniKatakana
            Case 2 'Kigou/記号　全角フォーム相当 FF00-FFEF
                strPattern = UniKigou
            Case 3 'Kanji/CJK 漢字のユニコード 4E00-9FBF
                strPattern = UniKanji

            Case 4 '0+1
                strPattern = UniHiragana & "|" & UniKatakana
            Case 5 '0+2
                strPattern = UniHiragana & "|" & UniKigou
            Case 6 '0+3
                strPattern = UniHiragana & "|" & UniKanji

            Case 7 '1+2
                strPattern = UniKatakana & "|" & UniKigou
            Case 8 '1+3
                strPattern = UniKatakana & "|" & UniKanji

            Case 9 '2+3
                strPattern = UniKigou & "|" & UniKanji

            Case 10 '0+1+2
                strPattern = UniHiragana & "|" & UniKatakana & "|" & UniKigou
            Case 11 '0+1+3
                strPattern = UniHiragana & "|" & UniKatakana & "|" & UniKanji

            Case 12 '0+2+3
                strPattern = UniHiragana & "|" & UniKigou & "|" & UniKanji

            Case 13 '1+2+3
                strPattern = UniKatakana & "|" & UniKigou & "|" & UniKanji

            Case 14 '0+1+2+3
                strPattern = UniHiragana & "|" & UniKatakana & "|" & UniKigou & "|" & UniKanji
        End Select
    End Sub

    ''' <summary>
    ''' 正規表現一致確認（固定長）
    ''' </summary>
    ''' <param name="strSearch">パターンチェックする文字</param>
    ''' <param name="strRegex">正規表現のパターン[\[\]-0-9a-zA-Z]</param>
    ''' <param name="intMaximum">最大文字数</param>
    ''' <param name="intResult">結果[Err0:正常/Err1:振り分けに関する情報/Err4410:例外開始(Err441x)]</param>
    ''' <param name="strMessage">結果報告文(Err441x)</param>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Private Sub ChkRegexFix(ByRef strSearch As String, ByVal strRegex As String, _
                             ByVal intMaximum As Integer, ByRef intResult As Integer, ByRef strMessage As String)
        Try
            ' The length quantifier uses intMaximum after ChkLen has resolved it. For an input of
            ' 4 characters with maximum 0, this becomes {4}.
            ' The bars only separate the ranges, so -[|] takes the bar character itself out of the class.
            If System.Text.RegularExpressions.Regex.IsMatch(strSearch, "[" & "|" & strRegex & "|" & "-[|]]{" & intMaximum & "}") Then
                intResult = 0 : strMessage = "正常"
            Else
                intResult = 4410 : strMessage = "正規表現のチェックで条件に合わない文字を検出しました。"
            End If
        Catch ex As Exception
            intResult = 4411 : strMessage = "正規表現のチェック中にエラーが発生しました。"
        End Try
    End Sub

    ''' <summary>
    ''' 正規表現一致確認（可変長/半角）
    ''' </summary>
    ''' <param name="strSearch">パターンチェックにより削除する文字列</param>
    ''' <param name="strRegex">正規表現のパターン[\[\]-0-9a-zA-Z]</param>
    ''' <param name="intMaximum">最大文字数</param>
    ''' <param name="intResult">結果[Err0:正常/Err1:振り分けに関する情報/Err4410:例外開始(Err441x)]</param>
    ''' <param name="strMessage">結果報告文(Err441x)</param>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Private Sub ChkRegex(ByRef strSearch As String, ByVal strRegex As String, _
                          ByVal intMaximum As Integer, ByRef intResult As Integer, ByRef strMessage As String)
        ' Starting as Nothing means a failed match or a caught exception skips the trimming step
        ' below.
        Dim mc As System.Text.RegularExpressions.Match = Nothing
        Try
            If System.Text.RegularExpressions.Regex.IsMatch(strSearch, "[" & "|" & strRegex & "|" & "-[|]]{1," & intMaximum & "}") Then
                intResult = 0 : strMessage = "正常"
                mc = System.Text.RegularExpressions.Regex.Match(strSearch, "[" & "|" & strRegex & "|" & "-[|]]{1," & intMaximum & "}")
            Else
                intResult = 4410 : strMessage = "正規表現のチェックで条件に合わない文字を検出しました。"
            End If
        Catch ex As Exception
            intResult = 4411 : strMessage = "正規表現のチェック中にエラーが発生しました。追加条件の文字列に誤りがないか確認してください。"
        End Try

        ' mc is set only when the match succeeded. When the matched run is shorter than the whole
        ' input, the caller's strSearch is replaced with that run and the result becomes 1, a
        ' notice rather than 0.
        If mc IsNot Nothing AndAlso Not strSearch = mc.Value Then
            strSearch = mc.Value
            intResult = 1 : strMessage = "注意：正規表現でマッチした文字列は全体の一部[ " & strSearch & " ]です。"
        End If
    End Sub

    ''' <summary>
    ''' 文字数のチェック
    ''' </summary>
    ''' <param name="intLen">入力文字数</param>
    ''' <param name="intFixation">最大文字数の扱い[0:固定/1:以内]</param>
    ''' <param name="intMaximum">最大文字数</param>
    ''' <param name="intResult">結果[Err0:正常/4400:入力文字数0文字(Err44xx)]</param>
    ''' <param name="strMessage">結果報告文(Err44xx)</param>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Private Sub ChkLen(ByVal intLen As Integer, ByRef intFixation As Integer, ByRef intMaximum As Integer, _
                        ByRef intResult As Integer, ByRef strMessage As String)
        ' Each call starts from 0, so a result left over from an earlier call is never reported.
        intResult = 0
        ' Zero length is checked before the other parameters, so an empty input always reports
        ' 4400.
        If intLen = 0 Then
            intResult = 4400 : strMessage = "入力文字数が0文字です。"
            Exit Sub
        End If

        If String.IsNullOrEmpty(intFixation) Then
            intFixation = 0
        Else
            If 1 < intFixation Then
                intResult = 4401 : strMessage = "「最大文字数の扱い」は[0:固定/1:以内]のみ有効です。"
                Exit Sub
            End If
        End If

        If String.IsNullOrEmpty(intMaximum) Then
            intMaximum = intLen
        Else
            ' A maximum of 0 means the input length is taken as the maximum.
            If intMaximum = 0 Then
                intMaximum = intLen
            End If
        End If

        ' Fixed mode requires the exact length. Limit mode rejects only longer input. For example,
        ' length 5 with maximum 3 in mode 1 gives 4403.
        If intFixation = 0 AndAlso Not intLen = intMaximum Then
            intResult = 4402 : strMessage = "入力文字数[ " & intLen & " ]と最大文字数[ " & intMaximum & " ]が一致しません。" & _
                                            "「最大文字数の扱い」で0:固定の場合は、一致しないといけません。"
        ElseIf intMaximum < intLen Then
            intResult = 4403 : strMessage = "入力文字数[ " & intLen & " ]が最大文字数[ " & intMaximum & " ]をこえています。"
        End If
    End Sub

    ''' <summary>
    ''' バージョン情報
    ''' </summary>
    ''' <returns>バージョン</returns>
    ''' <remarks>.NET Framework 4.0 最新更新日 [2012年 7月10日]</remarks>
    Public Function Version() As String
        Return "Version: 1.0"
    End Function
End Class
