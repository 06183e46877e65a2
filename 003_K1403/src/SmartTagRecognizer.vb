' Marks the words "geometrie" and "berechnung" in host text with two smart tag types at once for
' an Office smart tag host. SmartTagInitialize fills the keyword array and count, and Recognize2
' reads that shared state for each block of text it gets, so initialization has to come first.
' Every occurrence is committed twice, once for each type name from modGlobal, over the same
' position and length. The name, description, ProgId and count properties identify the recognizer
' and its two types to the host.
Imports Microsoft.Office.Interop

Public Class SmartTagRecognizer
    Implements SmartTag.ISmartTagRecognizer, SmartTag.ISmartTagRecognizer2


    ''' <summary>
    ''' Keyword list read from index 1 upward; element 0 stays unused because the loop in Recognize2
    ''' starts at 1.
    ''' </summary>
    Dim garKeyWords() As String
    ''' <summary>
    ''' Number of keywords to scan; while it is still 0, the For loop in Recognize2 makes no passes
    ''' and nothing is tagged.
    ''' </summary>
    Dim gintCountKeyWords As Integer

    Private ReadOnly Property ISmartTagRecognizer_Name(ByVal LocaleID As Integer) As String Implements SmartTag.ISmartTagRecognizer.Name
        Get
            ISmartTagRecognizer_Name = "Geometrie"
        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_Desc(ByVal LocaleID As Integer) As String Implements SmartTag.ISmartTagRecognizer.Desc
        Get
            ISmartTagRecognizer_Desc = "xlRezepte"
        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_ProgId() As String Implements SmartTag.ISmartTagRecognizer.ProgId
        Get
            ISmartTagRecognizer_ProgId = "K14_03.SmartTagRecognizer"
        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_SmartTagCount() As Integer Implements SmartTag.ISmartTagRecognizer.SmartTagCount
        Get
            ' Has to agree with the IDs 1 and 2 that SmartTagName handles.
            ISmartTagRecognizer_SmartTagCount = 2 'die Anzahl der verfügbaren SmartTags
        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_SmartTagDownloadURL(ByVal SmartTagID As Integer) As String Implements SmartTag.ISmartTagRecognizer.SmartTagDownloadURL
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_SmartTagName(ByVal SmartTagID As Integer) As String Implements SmartTag.ISmartTagRecognizer.SmartTagName
        Get
            ' Maps the 1-based ID to a type name; any other ID leaves the result as Nothing.
            Select Case SmartTagID
                Case 1
                    ISmartTagRecognizer_SmartTagName = gcstrSmarttagName1
                Case 2
                    ISmartTagRecognizer_SmartTagName = gcstrSmarttagName2
            End Select
        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer_PropertyPage(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) As Boolean
        Get

        End Get
    End Property

    Private ReadOnly Property ISmartTagRecognizer2_PropertyPage(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) As Boolean Implements SmartTag.ISmartTagRecognizer2.PropertyPage
        Get

        End Get
    End Property

    Private Sub ISmartTagRecognizer_Recognize(ByVal Text As String, ByVal DataType As SmartTag.IF_TYPE, ByVal LocaleID As Integer, ByVal RecognizerSite As SmartTag.ISmartTagRecognizerSite) Implements SmartTag.ISmartTagRecognizer.Recognize

    End Sub


    Private Sub ISmartTagRecognizer_DisplayPropertyPage(ByVal SmartTagID As Integer, ByVal LocaleID As Integer)

    End Sub

    Private Sub ISmartTagRecognizer_SmartTagInitialize(ByVal ApplicationName As String)

    End Sub

    Private Sub ISmartTagRecognizer2_DisplayPropertyPage(ByVal SmartTagID As Integer, ByVal LocaleID As Integer) Implements SmartTag.ISmartTagRecognizer2.DisplayPropertyPage

    End Sub

    Private Sub ISmartTagRecognizer2_Recognize2(ByVal Text As String, ByVal DataType As SmartTag.IF_TYPE, ByVal LocaleID As Integer, ByVal RecognizerSite2 As SmartTag.ISmartTagRecognizerSite2, ByVal ApplicationName As String, ByVal TokenList As SmartTag.ISmartTagTokenList) Implements SmartTag.ISmartTagRecognizer2.Recognize2
        Dim iKeyWord As Short, iPos As Short, iLen As Short, propBag1 As SmartTag.ISmartTagProperties, propBag2 As SmartTag.ISmartTagProperties

        'Jedes Wort soll klein geschrieben werden.
        Text = LCase(Text)

        'Jedes Schlüsselwort wird in "Suchmuster" ausgewertet.
        For iKeyWord = 1 To gintCountKeyWords
            ' InStr is 1-based and returns 0 when there is no match; the text has already been
            ' lowercased and the keywords are lowercase, so a match ignores case.
            iPos = InStr(Text, garKeyWords(iKeyWord)) 'Position des Schlüsselwortes in "Suchmuster"
            iLen = Len(garKeyWords(iKeyWord))         'Länge des Schlüsselwortes

            'Schlüsselworte sollen in Suchmuster mehrfach auftreten können, deshalb die Schleife
            Do While iPos > 0
                propBag1 = RecognizerSite2.GetNewPropertyBag

                propBag2 = RecognizerSite2.GetNewPropertyBag

                ' Both types cover the same range, so one word carries two smart tags, each with
                ' its own new property bag.
                RecognizerSite2.CommitSmartTag(gcstrSmarttagName1, iPos, iLen, propBag1)

                RecognizerSite2.CommitSmartTag(gcstrSmarttagName2, iPos, iLen, propBag2)
                ' Starting at iPos + iLen skips the match just found, so matches never overlap.
                ' Example: in "geometrie und geometrie" the first hit is at 1 with length 9. The
                ' next search starts at 10 and finds 15, and the search from 24 returns 0, which
                ' ends the loop.
                iPos = InStr(iPos + iLen, Text, garKeyWords(iKeyWord))
            Loop
        Next
    End Sub

    ''' <summary>
    ''' This is the initializer bound to ISmartTagRecognizer2, and it fills the keyword state that
    ''' Recognize2 reads.
    ''' </summary>
    Private Sub SmartTagInitialize(ByVal ApplicationName As String) Implements SmartTag.ISmartTagRecognizer2.SmartTagInitialize

        gintCountKeyWords = 2
        ' An upper bound of 2 gives indices 0 to 2, which fits the 1-based loop.
        ReDim garKeyWords(gintCountKeyWords)

        garKeyWords(1) = "geometrie"
        garKeyWords(2) = "berechnung"

    End Sub

End Class
