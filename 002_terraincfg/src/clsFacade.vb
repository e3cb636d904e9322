Public Class clsFacade
    Public CFGPath As String
    Public IsSilent As Boolean
    ''' <summary>
    ''' Returns the first line of settings.ini in the startup folder, the line SavePath writes. It
    ''' gives an empty string when the file can't be opened, and Nothing when the file is empty.
    ''' </summary>
    Public Function ReadPath() As String
        Dim tmp As String
        Dim sr As IO.StreamReader
        Try
            sr = New IO.StreamReader(Application.StartupPath & "\settings.ini")
        Catch ex As Exception
            Return ""
        End Try
        tmp = sr.ReadLine
        sr.Close()

        Return tmp
    End Function
    ''' <summary>
    ''' Reads pCFGFile from the startup folder as lines of "id;mode". Each mode goes into the third
    ''' column of every row whose text equals the id. An id such as "3-5" is an inclusive range, so
    ''' "3-5;2" sets rows 3, 4 and 5 to "2".
    ''' </summary>
    Public Sub SetupProduct(ByRef pList As System.Windows.Forms.ListView, ByVal pCFGFile As String)
        Dim path As String
        path = Application.StartupPath & "\" & pCFGFile

        Using sr As New IO.StreamReader(path)
        Dim sCurrline As String
        Dim sSplitlist
        Dim sSplitList2
        Dim lLoop As Long
        Do
            sCurrline = sr.ReadLine
            If IsNothing(sCurrline) Then Exit Do
            sSplitlist = sCurrline.Split(";")
            ' A line without "id;mode", such as a blank one, sets nothing.
            If UBound(sSplitlist) < 1 Then Continue Do
            If sSplitlist(0).ToString.Contains("-") = False Then
                ' With columns 1 and 3, SetSubItem matches on the row's own text and writes
                ' SubItems(2).
                SetSubItem(pList, 1, sSplitlist(0), 3, sSplitlist(1))
            End If
            If sSplitlist(0).ToString.Contains("-") = True Then

                sSplitList2 = sSplitlist(0).ToString.Split("-")
                For lLoop = sSplitList2(0) To sSplitList2(1)
                    SetSubItem(pList, 1, lLoop, 3, sSplitlist(1))
                Next
            End If

        Loop
        End Using

    End Sub
    ''' <summary>
    ''' Builds one row per [texture.N] section from N and the section's name= and flattenmode=
    ''' values, all lowercased. "!" marks a value not yet seen. Any section header clears all three,
    ''' so a section that lacks either key adds nothing.
    ''' </summary>
    Public Sub LoadTextureLayersToListView(ByRef pList As System.Windows.Forms.ListView)
        Dim sCurrline As String = ""
        Dim sTextureName As String
        Dim sFlattenMode As String
        Dim sTexture As String = "!"
        Const R_TEXTURE As String = "[texture."
        sTextureName = "!"
        sFlattenMode = "!"
        Dim sr As New IO.StreamReader(Facade.CFGPath)
        Dim lItem As ListViewItem

        Do
            sCurrline = sr.ReadLine
            If IsNothing(sCurrline) Then Exit Do
            sCurrline = sCurrline.Trim
            sCurrline = sCurrline.ToLower

            If Left(sCurrline, 1) = "[" Then sTextureName = "!" : sFlattenMode = "!" : sTexture = "!"
            If Left(sCurrline, Len(R_TEXTURE)) = R_TEXTURE Then
                ' Takes the text between the prefix and the closing bracket. "[texture.4]" has
                ' length 11, so Mid starts at 10 and takes 11-1-9 = 1 character, giving "4".
                sTexture = Mid(sCurrline, Len(R_TEXTURE) + 1, Len(sCurrline) - 1 - Len(R_TEXTURE))
            End If
            If Left(sCurrline, Len("name=")) = "name=" Then
                sTextureName = Right(sCurrline, Len(sCurrline) - Len("name="))
            End If

            If Left(sCurrline, Len("flattenmode=")) = "flattenmode=" Then
                sFlattenMode = Right(sCurrline, Len(sCurrline) - Len("flattenmode="))
            End If

            If sTexture <> "!" And sTextureName <> "!" And sFlattenMode <> "!" Then
                lItem = pList.Items.Add(sTexture)
                lItem.SubItems.Add(sTextureName)
                lItem.SubItems.Add(sFlattenMode)
                ' Clearing after the add stops later lines in the same section from adding a
                ' second row.
                sTextureName = "!" : sFlattenMode = "!" : sTexture = "!"
            End If
        Loop
        sr.Close()
    End Sub
    Public Sub SetSubItem(ByRef pList As System.Windows.Forms.ListView, ByVal pWhereCol As Long, ByVal pWhereValue As String, _
    ByVal pToCol As Long, ByVal pToValue As String)
        ' Column numbers arrive 1-based. After this step, 0 means the match is against the item
        ' text, and in that case pToCol is also shifted to a 0-based subitem index.
        pWhereCol = pWhereCol - 1
        Dim litem As ListViewItem
        If pWhereCol > 0 Then
            For Each litem In pList.Items
                If litem.SubItems(CInt(pWhereCol)).Text = pWhereValue Then
                    litem.SubItems(CInt(pToCol)).Text = pToValue
                End If
            Next
        Else
            For Each litem In pList.Items
                If litem.Text = pWhereValue Then
                    litem.SubItems(CInt(pToCol - 1)).Text = pToValue
                End If
            Next
        End If
    End Sub
    Public Sub SavePath(ByVal pPath As String)
        ' Overwrites settings.ini with the single line that ReadPath reads back.
        Dim sw As New IO.StreamWriter(Application.StartupPath & "\settings.ini")
        sw.WriteLine(pPath)
        sw.Close()
    End Sub
    ''' <summary>
    ''' Rewrites the config file, replacing each FlattenMode= line with the third column of the row
    ''' whose text equals the current texture number. All other lines are kept but trimmed, and
    ''' lines are joined with CRLF with no trailing newline.
    ''' </summary>
    Public Sub SaveTextureLayersFromListView(ByVal pList As System.Windows.Forms.ListView)
        Dim sTmp As String = ""
        Dim iWhichTexture As Integer
        Dim litem As ListViewItem
        Dim sCurrline As String
        Const R_TEXTURE As String = "[texture."
        Dim sr As New IO.StreamReader(Facade.CFGPath)
        Do
            sCurrline = sr.ReadLine
            If IsNothing(sCurrline) Then Exit Do
            sCurrline = sCurrline.Trim

            If Left(LCase(sCurrline), Len(R_TEXTURE)) = R_TEXTURE Then
                iWhichTexture = Mid(sCurrline, Len(R_TEXTURE) + 1, Len(sCurrline) - 1 - Len(R_TEXTURE))
            End If

            If Left(LCase(sCurrline), Len("flattenmode=")) = "flattenmode=" Then
                For Each litem In pList.Items
                    ' Only the first matching row is used, and the key is written back as
                    ' "FlattenMode=" whatever its original case.
                    If litem.Text = iWhichTexture Then sCurrline = "FlattenMode=" & litem.SubItems(2).Text : Exit For
                Next
            End If
            If sTmp <> "" Then sTmp = sTmp & vbCrLf
            sTmp = sTmp & sCurrline
        Loop
        ' The whole file is buffered and the reader closed before a writer opens the same path,
        ' because opening the writer truncates it.
        sr.Close()
        Dim sw As New IO.StreamWriter(Facade.CFGPath)

        sw.Write(sTmp)
        sw.Close()
    End Sub
End Class
