' Defines the node kinds of the language grid, plus small option enums for removal results, class
' scanning and search targets. Most node kinds are bit fields: the low byte, taken with
' ntMaskBasicType, numbers the base kind, and the higher bits are the context masks listed at the
' end. A kind can therefore be tested with And against a mask. Enabled and disabled variants of
' one kind share the base number and differ only in mask bits.
Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' See <see cref="clsLanguageGridRow"/>
''' </summary>
Public Enum enumNodeType

    ntComponent = 0

    '*** Control ***************************************************

    ntControl = &H2001 'base type
    ntChildObject = &H2002

    ''' <summary>
    ''' Worked example: &amp;H2303 is ntMaskControls (&amp;H2000) plus ntMaskCanBeTranslated
    ''' (&amp;H200) plus ntMaskEnabled (&amp;H100) plus base kind 3.
    ''' </summary>
    ntSimpleProperty = &H2303
    ''' <summary>
    ''' Same value with ntMaskEnabled cleared: &amp;H2303 minus &amp;H100 gives &amp;H2203.
    ''' </summary>
    ntSimplePropertyDisabled = &H2203

    ''' <summary>
    ''' Adds ntMaskNamedResource (&amp;H40000) to the simple property value &amp;H2303.
    ''' </summary>
    ntNamedResourceProperty = &H42303
    ntNamedResourcePropertyDisabled = &H42203

    ntStringArrayObject = &H2004
    ntStringArrayElement = &H2305
    ntStringArrayElementDisabled = &H2205

    ''' <summary>
    ''' ntMaskSource (&amp;H1000) marks source entries; base kind 6 is shared with the
    ''' named-resource and localizer variants below.
    ''' </summary>
    ntSourceCodeStringEnabled = &H1306
    ntSourceCodeStringDisabled = &H1206

    ntNamedResourceEnabled = &H41306
    ntNamedResourceDisbled = &H41206

    ntLocalizerEnabled = &H101306
    ntLocalizerDisbled = &H101206

    ntHtmlStringEnabled = &H4307
    ntHtmlStringDisabled = &H4207

    '*************************************************************

    '***** TriState-type values ****** Do not change order here ***
    ntProject = &H8
    ntDummyParentOfHiddenItem = &H9
    ntExtendedProperty = &H230A
    ntExtendedPropertyDisabled = &H220A

    '*****************************

    ntAspTag = &H430B
    ntAspTagDisabled = &H420B
    ntAspAttribute = &H430C
    ntAspAttributeDisabled = &H420C
    ntAspInferredAttrib = &H430D
    ntAspInferredAttribDisabled = &H420D
    ntAspTagInferredText = &H4317
    ntAspTagInferredTextDisabled = &H4217
    ''' <summary>
    ''' Carries only ntMaskAsp and base kind &amp;HE, so neither the enabled nor the translatable
    ''' bit is set.
    ''' </summary>
    ntAspInertTag = &H400E
    ntUndefined = &HF

    '*** Resource entry (Additional Resources) *********************

    ntResourceEnabled = &H8B10
    ntResourceDisabled = &H8A10

    ''' <summary>
    ''' &amp;H8710 sets ntMaskRequired (&amp;H400) where ntResourceEnabled sets ntMaskCanBeRenamed
    ''' (&amp;H800); ntNamedResourceRequired sets both, giving &amp;H8F10.
    ''' </summary>
    ntFixedResourceRequired = &H8710
    ntNamedResourceRequired = &H8F10

    '***** Attributes ****************************************************************************************************

    ntAttributeEnabled = &H11311
    ntAttributeDisabled = &H11211
    ntNamedResourceAttributeEnabled = &H51311
    ntNamedResourceAttributeDisabled = &H51211
    ''' <summary>
    ''' &amp;H251311 combines ntMaskDisplayAttribute, ntMaskNamedResource, ntMaskAttribute,
    ''' ntMaskSource, the enabled and translatable bits and base kind &amp;H11.
    ''' </summary>
    ntDisplayAttributeEnabled = &H251311
    ntDisplayAttributeDisabled = &H251211
    ntValidationAttributeEnabled = &H451311
    ntValidationAttributeDisabled = &H451211

    '*** Source code entry *****************************************

    ntAspScript = &H4012

    ntAspScriptStringEnabled = &H20313
    ntAspScriptStringDisabled = &H20213

    ntAspScriptEqualsEnabled = &H20314
    ntAspScriptEqualsDisabled = &H20214

    ntAspScriptHashEnabled = &H20315
    ntAspScriptHashDisabled = &H20215

    ntAspScriptStringResourceEnabled = &H60313
    ntAspScriptStringResourceDisbled = &H60213

    ntAspScriptEqualsResourceEnabled = &H60314
    ntAspScriptEqualsResourceDisbled = &H60214

    ntAspScriptHashResourceEnabled = &H60315
    ntAspScriptHashResourceDisbled = &H60215

    ntHtmlStringResource = &H44316

    ntRazorCodeStringEnabled = &HC0317
    ntRazorCodeStringDisabled = &H80217
    ntRazorHtmlStringEnabled = &HC0318
    ntRazorHtmlStringDisabled = &H80218
    ntRazorCodeLocalizerEnabled = &H180317
    ntRazorCodeLocalizerDisabled = &H180217
    ntRazorHtmlLocalizerEnabled = &H180318
    ntRazorHtmlLocalizerDisabled = &H180218


    '***** Context-Masks **************************************************************************************************

    ntMaskEnabled = &H100
    ntMaskCanBeTranslated = &H200
    ntMaskRequired = &H400
    ntMaskCanBeRenamed = &H800
    ntMaskSource = &H1000
    ntMaskControls = &H2000
    ntMaskAsp = &H4000
    ntMaskAdditionalResources = &H8000
    ntMaskAttribute = &H10000
    ntMaskAspScript = &H20000
    ntMaskNamedResource = &H40000
    ntMaskRazor = &H80000
    ntMaskLocalizer = &H100000
    ntMaskDisplayAttribute = &H200000
    ntMaskValidationAttribute = &H400000
    ntMaskCppDefine = &H800000

    ''' <summary>
    ''' Keeps only the low byte, the base kind shared by all variants; for example
    ''' ntAspAttributeDisabled And ntMaskBasicType gives &amp;HC.
    ''' </summary>
    ntMaskBasicType = &HFF

End Enum

Public Enum enumRemoveItemResult
    Deleted
    Removed
    NotFound
End Enum

Friend Enum enumScanClasses
    No
    Yes
    OneLevelOnly
End Enum

Friend Enum enumSearchForWhat
    Text
    StringID
End Enum
