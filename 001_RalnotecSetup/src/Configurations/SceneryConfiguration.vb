' Reads and writes a sectioned key=value settings file holding one general section and a list of
' numbered area sections, and keeps those areas in memory for editing. Load fills the shared area
' list and the general values, the editing methods change titles, paths and layer numbers in that
' list, and Save writes it back out through each area's GetFileEntry. Layer numbers set the order
' of the areas, so every insert or removal by title shifts the other layers to keep them unique
' and without gaps. Normalize renumbers layers and area numbers into one consecutive run.
Imports System.IO

Namespace Configurations
    Public Class SceneryConfiguration
        ''' <summary>
        ''' The single list every method reads and changes; the private Areas property returns this
        ''' same instance, so changes made through it persist until the next Load clears it.
        ''' </summary>
        Private m_Areas As New List(Of SceneryConfigurationArea)

        Public Property Title As String = ""
        Public Property Description As String = ""
        Public Property CleanOnExit As Boolean = False

        Private ReadOnly Property Areas As List(Of SceneryConfigurationArea)
            Get
                Return Me.m_Areas
            End Get
        End Property

        ''' <summary>
        ''' Starts at 0, so an empty list yields 0 and layers at or below zero never raise the
        ''' result.
        ''' </summary>
        Private Function GetHighestLayer() As Integer
            Dim Highest As Integer = 0
            For Each element As SceneryConfigurationArea In Me.Areas
                If element.Layer > Highest Then Highest = element.Layer
            Next
            Return Highest
        End Function

        Private Function GetHighestAreaNumber() As Integer
            Dim Highest As Integer = 0
            For Each element As SceneryConfigurationArea In Me.Areas
                If element.AreaNumber > Highest Then Highest = element.AreaNumber
            Next
            Return Highest
        End Function

        ''' <summary>
        ''' Matches titles case-insensitively by lowering both sides and returns the first match in
        ''' list order, or Nothing when none matches.
        ''' </summary>
        Public Function GetArea(
        ByVal pTitle As String) As SceneryConfigurationArea
            For Each element As SceneryConfigurationArea In Me.Areas
                If element.Title.ToLower() = pTitle.ToLower() Then
                    Return element
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same case-insensitive match as GetArea, but collects every area with that title; returns
        ''' an empty list rather than Nothing when none match.
        ''' </summary>
        Public Function GetAreas(
        ByVal pTitle As String) As List(Of SceneryConfigurationArea)
            Dim List As New List(Of SceneryConfigurationArea)

            For Each element As SceneryConfigurationArea In Me.Areas
                If element.Title.ToLower() = pTitle.ToLower() Then
                    List.Add(element)
                End If
            Next
            Return List
        End Function

        ''' <summary>
        ''' Section headers and keys are matched case-insensitively after leading spaces are
        ''' trimmed, but values are taken from the original line so their case is kept. Keys seen
        ''' before any header are ignored because both section flags start False.
        ''' </summary>
        Public Sub Load(pFilePath As String)
            Dim Lines As String() = File.ReadAllLines(pFilePath)
            Dim LoweredLine As String = ""
            Dim List As String() = Nothing
            Dim IsGeneral As Boolean = False
            Dim IsArea As Boolean = False
            Dim CurrentArea As SceneryConfigurationArea = Nothing

            ' Records the path of the loaded file before parsing, so it is set even if parsing
            ' later throws.
            Helpers.SetupHelper.Variable(
                "SceneryConfigurationPath") = pFilePath

            Me.Areas.Clear()

            For Each line As String In Lines
                LoweredLine = line.ToLower().TrimStart()

                If LoweredLine = "[general]" Then
                    IsGeneral = True
                    IsArea = False
                    CurrentArea = Nothing
                ElseIf LoweredLine.StartsWith("[area.") Then
                    IsGeneral = False
                    IsArea = True
                    CurrentArea = New SceneryConfigurationArea()
                    ' The number comes from the header text, not the Layer key: "[Area.005]" loses
                    ' its first and last characters to give "Area.005", splitting on "." gives
                    ' "005", and CInt makes 5.
                    CurrentArea.AreaNumber = CInt(line.Substring(
                        1, line.Length - 2).Split(CChar(".")).GetValue(1))
                    Me.Areas.Add(CurrentArea)
                End If

                If LoweredLine.StartsWith("title=") Then
                    ' Splitting into at most two parts keeps any further "=" inside the value, so
                    ' "Title=a=b" gives the title "a=b".
                    List = line.Split(New Char() {CChar("=")}, 2)

                    If IsGeneral Then Me.Title = List(1)
                    If IsArea Then CurrentArea.Title = List(1)
                End If

                If LoweredLine.StartsWith("description=") Then
                    List = line.Split(New Char() {CChar("=")}, 2)

                    If IsGeneral Then Me.Description = List(1)
                End If

                If LoweredLine.StartsWith("clean_on_exit=") Then
                    ' Split has no limit here, so only the text between the first and second "="
                    ' is converted; CBool accepts the TRUE and FALSE that Save writes.
                    List = line.Split(CChar("="))

                    If IsGeneral Then Me.CleanOnExit = CBool(List(1))
                End If

                If LoweredLine.StartsWith("texture_id=") Then
                    List = line.Split(New Char() {CChar("=")}, 2)

                    If IsArea Then CurrentArea.TextureId = List(1)
                End If

                If LoweredLine.StartsWith("layer=") Then
                    List = line.Split(CChar("="))

                    If IsArea Then CurrentArea.Layer = CInt(List(1))
                End If

                If LoweredLine.StartsWith("active=") Then
                    List = line.Split(CChar("="))

                    If IsArea Then CurrentArea.IsActive = CBool(List(1))
                End If

                If LoweredLine.StartsWith("required=") Then
                    List = line.Split(CChar("="))

                    If IsArea Then CurrentArea.IsRequired = CBool(List(1))
                End If

                If LoweredLine.StartsWith("local=") Then
                    List = line.Split(New Char() {CChar("=")}, 2)

                    If IsArea Then CurrentArea.Local = List(1)
                End If

                If LoweredLine.StartsWith("remote=") Then
                    List = line.Split(New Char() {CChar("=")}, 2)

                    If IsArea Then CurrentArea.Remote = List(1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The output starts with the general section, puts a blank line between area entries and
        ''' has no trailing line break. When pSorted is True the areas are written in the order
        ''' SortAreaList returns; otherwise they are written in list order.
        ''' </summary>
        Public Sub Save(
        ByVal pFilePath As String,
        ByVal pSorted As Boolean)
            Dim Output As String = "[General]"
            Dim SortedList As IEnumerable(Of SceneryConfigurationArea) = Nothing

            If pSorted = True Then
                SortedList = Helpers.SetupHelper.SortAreaList(
                    Me.Areas)

            Else
                SortedList = Me.Areas
            End If

            Output += vbCrLf + "Title=" + Me.Title
            Output += vbCrLf + "Description=" + Me.Description
            Output += vbCrLf + "Clean_on_Exit=" + Me.CleanOnExit.ToString().ToUpper()

            For Each item As SceneryConfigurationArea In SortedList
                Output += vbCrLf + vbCrLf + item.GetFileEntry()
            Next

            File.WriteAllText(pFilePath, Output)
        End Sub

        ''' <summary>
        ''' Returns False and changes nothing when no area matches. Only the first case-insensitive
        ''' match is renamed.
        ''' </summary>
        Public Function RenameArea(
        ByVal pFromTitle As String,
        ByVal pToTitle As String) As Boolean
            Dim Area As SceneryConfigurationArea = Me.GetArea(
                pFromTitle)

            If Area Is Nothing Then Return False
            Area.Title = pToTitle

            Return True
        End Function

        ''' <summary>
        ''' Returns the remote path the area had before the change, or "" when no area matches, so
        ''' the caller cannot tell a missing area from an empty previous value.
        ''' </summary>
        Public Function SetRemotePath(
        ByVal pFromTitle As String,
        ByVal pRemotePath As String) As String
            Dim Area As SceneryConfigurationArea = Me.GetArea(
                pFromTitle)
            Dim Current As String = ""

            If Area Is Nothing Then Return ""

            Current = Area.Remote
            Area.Remote = pRemotePath

            Return Current
        End Function

        Public Function SetLocalPath(
        ByVal pFromTitle As String,
        ByVal pLocalPath As String) As String
            Dim Area As SceneryConfigurationArea = Me.GetArea(
                pFromTitle)
            Dim Current As String = ""

            If Area Is Nothing Then Return ""

            Current = Area.Local
            Area.Local = pLocalPath

            Return Current
        End Function

        ''' <summary>
        ''' Titles are compared case-sensitively here, unlike GetArea. After the first match is
        ''' removed, every layer above it moves down by one to close the gap: removing layer 3 from
        ''' layers 1 to 5 turns 4 and 5 into 3 and 4.
        ''' </summary>
        Public Sub RemoveArea(ByVal pTitle As String)
            Dim Area As SceneryConfigurationArea = Nothing

            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Title = pTitle Then
                    Area = item
                    Exit For
                End If
            Next

            If Area Is Nothing Then Return

            Me.Areas.Remove(Area)

            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Layer > Area.Layer Then
                    item.Layer -= 1
                End If
            Next
        End Sub

        ''' <summary>
        ''' Removes only that instance and leaves the other layers unchanged, so a gap can remain
        ''' where it was.
        ''' </summary>
        Public Sub RemoveArea(ByVal pArea As SceneryConfigurationArea)
            Me.Areas.Remove(pArea)
        End Sub

        ''' <summary>
        ''' The area is added before the maxima are computed, so its own current values count too:
        ''' with a highest existing layer of 5 and pArea.Layer at 0 it gets 6, but if pArea.Layer
        ''' was already 10 it gets 11.
        ''' </summary>
        Public Sub AddArea(ByVal pArea As SceneryConfigurationArea)
            Me.Areas.Add(pArea)
            pArea.Layer = Me.GetHighestLayer() + 1
            pArea.AreaNumber = Me.GetHighestAreaNumber() + 1
        End Sub

        ''' <summary>
        ''' Every layer at or above the target moves up by one before the new area takes the freed
        ''' number: layers 1, 2, 3 inserted before 2 become 1, 3, 4, and the new area is 2.
        ''' </summary>
        Public Sub InsertAreaBeforeLayer(
        ByVal pArea As SceneryConfigurationArea,
        ByVal pBeforeLayer As Integer)
            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Layer >= pBeforeLayer Then
                    item.Layer += 1
                End If
            Next
            Me.Areas.Add(pArea)
            pArea.Layer = pBeforeLayer
        End Sub

        ''' <summary>
        ''' Only layers above the target move up, so the new area sits directly after it: layers 1,
        ''' 2, 3 inserted after 2 become 1, 2, 4, and the new area is 3.
        ''' </summary>
        Public Sub InsertAreaAfterLayer(
        ByVal pArea As SceneryConfigurationArea,
        ByVal pAfterLayer As Integer)
            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Layer > pAfterLayer Then
                    item.Layer += 1
                End If
            Next
            Me.Areas.Add(pArea)
            pArea.Layer = pAfterLayer + 1
        End Sub

        ''' <summary>
        ''' Finds the reference area by title pattern and takes the first match in list order rather
        ''' than layer order. The title is treated as a pattern: "*x*" means contains x, "*x" means
        ''' ends with x, "x*" means starts with x, and any title always matches on exact,
        ''' case-sensitive equality.
        ''' </summary>
        Public Sub InsertAreaAfterLayer(
        ByVal pArea As SceneryConfigurationArea,
        ByVal pAfterLayerTitle As String)
            Dim Found As Boolean = False
            Dim Layer As Integer = -1

            For Each item As SceneryConfigurationArea In Me.Areas
                Found = False
                If item.Title = pAfterLayerTitle Then Found = True
                If pAfterLayerTitle.StartsWith("*") AndAlso
               pAfterLayerTitle.EndsWith("*") AndAlso
               item.Title.Contains(
                   pAfterLayerTitle.Substring(1, pAfterLayerTitle.Length - 2)) Then Found = True
                If pAfterLayerTitle.StartsWith("*") AndAlso
               pAfterLayerTitle.EndsWith("*") = False AndAlso
               item.Title.EndsWith(
                   pAfterLayerTitle.Substring(1)) Then Found = True
                If pAfterLayerTitle.StartsWith("*") = False AndAlso
               pAfterLayerTitle.EndsWith("*") AndAlso
               item.Title.StartsWith(
                   pAfterLayerTitle.Substring(0, pAfterLayerTitle.Length - 1)) Then Found = True

                If Found Then
                    Layer = item.Layer
                    Exit For
                End If
            Next

            ' -1 marks that no area matched, and the layers are shifted only after this check, so
            ' a failed lookup leaves the list unchanged.
            If Layer = -1 Then Throw New Exception(
                "The layer with the title '" +
                pAfterLayerTitle +
                "' was not found in your scenery.cfg!")

            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Layer > Layer Then
                    item.Layer += 1
                End If
            Next
            Me.Areas.Add(pArea)
            pArea.Layer = Layer + 1
        End Sub

        ''' <summary>
        ''' Uses the same title patterns and first-match rule as the title-based
        ''' InsertAreaAfterLayer, then applies the numeric before-layer shift to the layer it found.
        ''' </summary>
        Public Sub InsertAreaBeforeLayer(
        ByVal pArea As SceneryConfigurationArea,
        ByVal pBeforeLayerTitle As String)
            Dim Found As Boolean = False
            Dim Layer As Integer = -1

            For Each item As SceneryConfigurationArea In Me.Areas
                Found = False
                If item.Title = pBeforeLayerTitle Then Found = True
                If pBeforeLayerTitle.StartsWith("*") AndAlso
               pBeforeLayerTitle.EndsWith("*") AndAlso
               item.Title.Contains(
                   pBeforeLayerTitle.Substring(1, pBeforeLayerTitle.Length - 2)) Then Found = True
                If pBeforeLayerTitle.StartsWith("*") AndAlso
               pBeforeLayerTitle.EndsWith("*") = False AndAlso
               item.Title.EndsWith(
                   pBeforeLayerTitle.Substring(1)) Then Found = True
                If pBeforeLayerTitle.StartsWith("*") = False AndAlso
               pBeforeLayerTitle.EndsWith("*") AndAlso
               item.Title.StartsWith(
                   pBeforeLayerTitle.Substring(0, pBeforeLayerTitle.Length - 1)) Then Found = True

                If Found Then
                    Layer = item.Layer
                    Exit For
                End If
            Next

            If Layer = -1 Then Throw New Exception(
                "The layer with the title '" +
                pBeforeLayerTitle +
                "' was not found in your scenery.cfg!")

            For Each item As SceneryConfigurationArea In Me.Areas
                If item.Layer >= Layer Then
                    item.Layer += 1
                End If
            Next
            Me.Areas.Add(pArea)
            pArea.Layer = Layer
        End Sub

        ''' <summary>
        ''' Assigns consecutive numbers in the order SortAreaList returns, and sets Layer and
        ''' AreaNumber to the same value: with pLowestLayerNumber 1 and three areas they become 1, 2
        ''' and 3.
        ''' </summary>
        Public Sub Normalize(ByVal pLowestLayerNumber As Integer)
            Dim StartNumber As Integer = pLowestLayerNumber
            Dim SortedList As IEnumerable(Of SceneryConfigurationArea) = Helpers.SetupHelper.SortAreaList(
                Me.Areas)

            For Each item As SceneryConfigurationArea In SortedList
                item.Layer = StartNumber
                item.AreaNumber = StartNumber

                StartNumber += 1
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Holds one area section; Load fills it from the file and GetFileEntry turns it back into text
    ''' for Save.
    ''' </summary>
    Public Class SceneryConfigurationArea
        Public Property AreaNumber As Integer = 0
        Public Property Title As String = ""
        Public Property TextureId As String = ""
        Public Property Layer As Integer = 0
        Public Property IsActive As Boolean = False
        Public Property IsRequired As Boolean = False
        Public Property Local As String = ""
        Public Property Remote As String = ""

        Public Function GetFileEntry() As String
            ' The header number comes from Layer, padded to three digits, not from AreaNumber:
            ' layer 7 gives "[Area.007]", and on the next Load this becomes the area's AreaNumber.
            Dim Output As String = "[Area." + Me.Layer.ToString("000") + "]"

            Output += (vbCrLf + "Title=" + Me.Title)
            ' Texture_ID is written only when it is not empty, while Local and Remote below are
            ' also skipped when they hold only whitespace.
            If Me.TextureId.Length > 0 Then
                Output += vbCrLf + "Texture_ID=" + Me.TextureId
            End If
            Output += (vbCrLf + "Layer=" + Me.Layer.ToString())
            ' Boolean values are written as TRUE or FALSE in upper case, which CBool in Load reads
            ' back.
            Output += (vbCrLf + "Active=" + Me.IsActive.ToString().ToUpper())
            Output += (vbCrLf + "Required=" + Me.IsRequired.ToString().ToUpper())
            If Me.Local.Trim().Length > 0 Then
                Output += vbCrLf + "Local=" + Me.Local
            End If
            If Me.Remote.Trim().Length > 0 Then
                Output += vbCrLf + "Remote=" + Me.Remote
            End If

            Return Output
        End Function

    End Class

End Namespace
