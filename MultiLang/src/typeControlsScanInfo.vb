' Holds settings for a controls scan: a bracket pair, a resource set, nested translation
' dictionaries and a flag for scanning resource names.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Resources

''' <summary>
''' Used for <see cref="clsControlsScan"/> module.
''' </summary>
Friend Structure typeControlsScanInfo

    Public LeftBracket As Char
    Public RightBracket As Char
    Public ResSet As ResourceSet
    Public TranslationsFromResx As Dictionary(Of String, Dictionary(Of String, String))
    Public ScanResourceNames As Boolean

End Structure
