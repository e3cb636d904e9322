' Enumerates the languages that Translator maps to en-US and ru-RU cultures.
Imports System.Resources

Namespace Globalization
    Public Enum Languages
        English
        Russian
    End Enum
End Namespace
