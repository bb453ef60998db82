' Keeps sender-to-folder filing rules in a list and mirrors them in a pipe-separated text file.
' Add and DeleteRule change both the list and the file, while IgnoreRuleThisSession changes only
' the list, so that rule returns on the next load. FindRule returns the first rule whose search
' string occurs in a sender name, so list order decides which rule wins.
Imports System.IO

Public Class Rules
    Inherits System.Collections.CollectionBase
    Public PathRulesFile As String
    Private DirInfoRulesFile As DirectoryInfo

    ''' <summary>
    ''' Uses HOMESHARE when set, otherwise APPDATA, giving &lt;base&gt;\Outlook\rules.olk; load
    ''' errors are not passed on here, so an unreadable file leaves the list empty.
    ''' </summary>
    Sub New()
        If Environ("HOMESHARE") <> "" Then
            DirInfoRulesFile = New DirectoryInfo(Environ("HOMESHARE") + "\Outlook")
        Else
            DirInfoRulesFile = New DirectoryInfo(Environ("APPDATA") + "\Outlook")
        End If
        PathRulesFile = DirInfoRulesFile.FullName + "\rules.olk"
        Load(PathRulesFile)
    End Sub

    ''' <summary>
    ''' The rule is appended without resorting, and it stays in the list even if writing the file
    ''' fails.
    ''' </summary>
    Public Sub Add(ByVal aRule As Rule)
        InnerList.Add(aRule)
        WriteRuleToFile(aRule)
    End Sub

    Public Function GetRule(ByVal aSenderSearchString As String) As Rule
        For Each r As Rule In InnerList
            If r.SenderSearchString = aSenderSearchString Then
                Return r
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' InStr returns a 1-based position or 0, so any nonzero position is a match; a sender "Jane
    ''' Smith" matches a rule "Smith".
    ''' </summary>
    Public Function FindRule(ByVal aSenderName As String) As Rule
        For Each r As Rule In InnerList
            If InStr(aSenderName, r.SenderSearchString) Then
                Return r
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Every file line with this search string is removed, but only the first matching rule leaves
    ''' the list.
    ''' </summary>
    Public Sub DeleteRule(ByVal aSenderSearchString As String)
        Dim rule As Rule = GetRule(aSenderSearchString)
        If rule IsNot Nothing Then
            RemoveRuleFromFile(rule)
            InnerList.Remove(rule)
        End If
    End Sub

    Public Sub IgnoreRuleThisSession(ByVal aSenderSearchString As String)
        Dim rule As Rule = GetRule(aSenderSearchString)
        If rule IsNot Nothing Then
            InnerList.Remove(rule)
        End If
    End Sub
    Default Public ReadOnly Property Item(ByVal index As Integer) As Rule
        Get
            Return CType(InnerList(index), Rule)
        End Get
    End Property
    Public Sub Load(ByVal PathRulesFile As String, Optional ByRef ErrInfo As String = "")
        Dim sr As StreamReader = Nothing
        Try
            sr = New StreamReader(PathRulesFile)
            While Not sr.EndOfStream
                Dim line As String = sr.ReadLine
                ' Lines whose first non-blank character is a semicolon are skipped; any other line
                ' needs exactly three fields, or it is ignored.
                If Left(Trim(line), 1) = ";" Then Continue While ' ignore remarks
                Dim ar As Array = Split(line, "|")
                If ar.Length = 3 Then
                    ' The third field is converted to Boolean implicitly, so it must be text such
                    ' as True or False.
                    Dim r As New Rule(ar(0), ar(1), ar(2))
                    InnerList.Add(r)
                End If
            End While

            ' Sorting ascending and then reversing gives descending order, which puts "Smith J"
            ' ahead of its prefix "Smith", so FindRule tries the more specific rule first.
            InnerList.Sort(Comparer(Of Rule).Create(Function(x, y) x.SenderSearchString.CompareTo(y.SenderSearchString)))
            InnerList.Reverse()
            sr.Close()
        Catch ex As Exception
            ' The error is reported through ErrInfo rather than raised, and the reader is closed
            ' on this path too.
            ErrInfo = ex.Message
            If sr IsNot Nothing Then sr.Close()
        End Try
    End Sub

    Private Sub WriteRuleToFile(ByVal r As Rule)
        Try
            Dim line As String = r.SenderSearchString & "|" & r.TargetPathOlkFolder & "|" & r.OpenToRead
            Dim writer As StreamWriter
            If Not File.Exists(PathRulesFile) Then
                ' Creates the Outlook folder first, because File.CreateText needs an existing
                ' directory.
                DirInfoRulesFile.Create()
                writer = File.CreateText(PathRulesFile)
            Else
                writer = File.AppendText(PathRulesFile)
            End If
            writer.WriteLine(line)
            writer.Close()
        Catch ex As Exception
            MsgBox("QuickFiler could not save the rule in " & PathRulesFile & ": " & ex.Message)
        End Try
    End Sub

    Private Sub RemoveRuleFromFile(ByVal r As Rule)
        Try
            Dim lines As New List(Of String)(File.ReadAllLines(PathRulesFile))
            ' Walks backwards so that RemoveAt does not shift lines that are still to be checked.
            For line As Integer = lines.Count - 1 To 0 Step -1
                Dim ar As Array = Split(lines(line), "|")
                If ar.Length = 3 Then
                    If String.Compare(ar(0), r.SenderSearchString) = 0 Then
                        lines.RemoveAt(line)
                    End If
                End If
            Next line
            File.WriteAllLines(PathRulesFile, lines.ToArray())
        Catch ex As Exception
            MsgBox("QuickFiler could not delete the rule from " & PathRulesFile & ": " & ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Holds one filing rule whose three values are set only in the constructor.
''' </summary>
Public Class Rule
    Private m_SenderSearchString As String
    Private m_TargetPathOlkFolder As String
    Private m_OpenToRead As Boolean

    Sub New(ByVal SenderSearchString As String, ByVal TargetPathOlkFolder As String, ByVal OpenToRead As Boolean)
        m_SenderSearchString = SenderSearchString             ' Set the string of text for the sender of the message
        m_TargetPathOlkFolder = TargetPathOlkFolder           ' Set the QuickFiler target path
        m_OpenToRead = OpenToRead                             ' Set the OpenToRead property
    End Sub

    Public ReadOnly Property SenderSearchString() As String
        Get
            Return m_SenderSearchString
        End Get
    End Property

    Public ReadOnly Property TargetPathOlkFolder() As String
        Get
            Return m_TargetPathOlkFolder                        ' Return the Outlook target path for QuickFiler
        End Get
    End Property

    Public ReadOnly Property OpenToRead() As Boolean
        Get
            Return m_OpenToRead                        ' Return whether the OpenToRead property is True or False
        End Get
    End Property


End Class
