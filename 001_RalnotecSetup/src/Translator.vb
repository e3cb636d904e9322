' Looks up localized strings in the "Ralnotec.Setup" resources for a chosen language. A
' constructor turns the Languages value into a specific culture through LanguageCulture and stores
' it in the CultureInfo property. GetString then uses that culture for every lookup, so setting
' CultureInfo later overrides the constructor's choice.
Imports System.Globalization
Imports System.Reflection
Imports System.Resources

Imports Ralnotec.Setup.Globalization

Public Class Translator
    ''' <summary>
    ''' Resources named "Ralnotec.Setup" are looked up in this assembly, falling back to neutral
    ''' resources when a culture has none.
    ''' </summary>
    Private _ResourceManager As New ResourceManager("Ralnotec.Setup", System.Reflection.Assembly.GetExecutingAssembly)

    ''' <summary>
    ''' Defaults to English, so the parameterless constructor yields en-US.
    ''' </summary>
    Private _lang As Languages = Languages.English

    Public Sub New()
        _CultureInfo = CultureInfo.CreateSpecificCulture(LanguageCulture.Name)
    End Sub

    Public Sub New(ByVal _language As Languages)
        _lang = _language
        _CultureInfo = CultureInfo.CreateSpecificCulture(LanguageCulture.Name)
    End Sub

    Public Function GetString(ByVal _key As String) As String
        Dim _result As String = _key
        _result = _ResourceManager.GetString(_key, _CultureInfo)

        ' A key with no resource entry or an empty value comes back unchanged, e.g. an unknown key
        ' "Title" returns "Title".
        If _result Is Nothing OrElse _result = "" Then
            _result = _key
        End If

        Return _result
    End Function

    Private _CultureInfo As CultureInfo
    Public Property CultureInfo() As CultureInfo
        Get
            Return _CultureInfo
        End Get
        Set(ByVal value As CultureInfo)
            _CultureInfo = value
        End Set
    End Property

    Private ReadOnly Property LanguageCulture() As CultureInfo
        Get
            Select Case _lang
                Case Languages.English
                    Return New CultureInfo("en-US")


                Case Languages.Russian
                    Return New CultureInfo("ru-RU")
            End Select
            ' A value with no matching case, such as an integer cast to Languages outside the
            ' enum, also falls back to en-US.
            Return New CultureInfo("en-US")
        End Get
    End Property
End Class
