namespace MultiLangCommon
{
    /// <summary>
    /// Project Kind Constants with conversion to project type string
    /// In addition to what's in the interop dll
    /// </summary>
    public class PrjKind2
    {
        /// <summary>
        /// Project type GUIDs as they appear in solution and project files. Compare them as strings
        /// in this braced, upper-case form.
        /// </summary>
        public const string prjKindFolder = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}";
        public const string prjKindWindowsCS = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}";
        public const string prjKindWindowsVB = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}";
        public const string prjKindWindowsCpp = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}";
        public const string prjKindWebApplication = "{349C5851-65DF-11DA-9384-00065B846F21}";
        public const string prjKindWebSite = "{E24C65DC-7377-472B-9ABA-BC803B73C61A}";
        public const string prjKindDistributedSystem = "{F135691A-BF7E-435D-8960-F99683D2D49C}";
        public const string prjKindWindowsCommunicationFoundation = "{3D9AD99F-2412-4246-B90B-4EAA41C64699}";
        public const string prjKindWindowsPresentationFoundation = "{60DC8134-EBA5-43B8-BCC9-BB4BC16C2548}";
        public const string prjKindVisualDatabaseTools = "{C252FEB5-A946-4202-B1D4-9916A0590387}";
        public const string prjKindDatabase = "{A9ACE9BB-CECE-4E62-9AA4-C7E7C5BD2124}";
        public const string prjKindDatabaseOther = "{4F174C21-8C12-11D0-8340-0000F80270F8}";
        public const string prjKindTest = "{3AC096D0-A1C2-E12C-1390-A8335801FDAB}";
        public const string prjKindLegacySmartDeviceCS = "{20D4826A-C6FA-45DB-90F4-C717570B9F32}";
        public const string prjKindLegacySmartDeviceVB = "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}";
        public const string prjKindSmartDeviceCS = "{4D628B5B-2FBC-4AA6-8C16-197242AEB884}";
        public const string prjKindSmartDeviceVB = "{68B1623D-7FB9-47D8-8664-7ECEA3297D4F}";
        public const string prjKindWorkflowCS = "{14822709-B5A1-4724-98CA-57A101D1B079}";
        public const string prjKindWorkflowVB = "{D59BE175-2ED0-4C54-BE3D-CDAA9F3214C8}";
        public const string prjKindDeploymentMergeModule = "{06A35CCD-C46D-44D5-987B-CF40FF872267}";
        public const string prjKindDeploymentCab = "{3EA9E505-35AC-4774-B492-AD1749C4943A}";
        public const string prjKindDeploymentSetup = "{978C614F-708E-4E1A-B201-565925725DBA}";
        public const string prjKindDeploymentSmartDeviceCab = "{AB322303-2255-48EF-A496-5904EB18DA55}";
        public const string prjKindVisualStudioToolsForApplications = "{A860303F-1F3F-4691-B57E-529FC101A107}";
        public const string prjKindVisualStudioToolsForOffice = "{BAA0C2D2-18E2-41B9-852F-F413020CAA33}";
        public const string prjKindSharePointWorkflow = "{F8810EC1-6754-47FC-A15F-DFABD2E3FA90}";
        public const string prjKindXNAWindows = "{6D335F3A-9D43-41B4-9D22-F6F17C4BE596}";
        public const string prjKindXNAXBox = "{2DF5C3F4-5A5F-47A9-8E94-23B4456F55E2}";
        public const string prjKindXNAZune = "{D399B71A-8929-442A-A9AC-8BEC78BB2433}";
        public const string prjKindSharePointVB = "{EC05E597-79D4-47F3-ADA0-324C4F7C7484}";
        public const string prjKindSharePointCS = "{593B0543-81F6-4436-BA1E-4747859CAAE2}";
        public const string prjKindSilverlight = "{A1591282-1198-4647-A2B1-27E5FF5F6F3B}";
        /// <summary>
        /// GUIDs for Windows Store and universal app project types.
        /// </summary>
        public const string prjWindowsStoreApp = "{BC8A1FFA-BEE3-4634-8014-F334798102B3}";

        /// <summary>
        /// GUIDs for the Windows Phone 8.1 project types.
        /// </summary>
        public const string prjWindowsPhone_8_1 = "{76F1466A-8B6D-4E39-A767-685A06062A39}";
        public const string prjWindowsPhone_8_1_SilverlightCS = "{C089C8C0-30E0-4E22-80C0-CE093F111A43}";
        public const string prjWindowsPhone_8_1_SilverlightVB = "{DB03555F-0C8B-43BE-9FF9-57896B3C5E56}";

        public const string prjWindowsStoreUniversal = "{D954291E-2A0B-460D-934E-DC6B0785DB48}"; //"Windows (Store) (C#, Visual Basic)"
        public const string prjWindowsStorePortableUniversal = "{786C830F-07A1-408B-BD7F-6EE04809D6DB}"; //"Portable Class Library"
        public const string prjUniversalWindowsClassLibrary = "{A5A43C5B-DE2A-4C0C-9213-0A381AF9435A}"; //"Universal Windows Class Library (C#, Visual Basic, F#)"
        public const string prjLightSwitch = "{8BB0C5E8-0616-4F60-8E55-A43933E57E9C}"; //"LightSwitch Desktop (C#, VB.NET)"
        public const string prjLightSwitchProject = "{581633EB-B896-402F-8E60-36F3DA191C85}"; //LightSwitch Cloud/Browser
        public const string prjOfficeSharepointApp = "{C1CDDADD-2546-481F-9697-4EA41081F2FC}";

        /// <summary>
        /// Two separate GUIDs both identify ASP.NET Core projects, so a check for that project type
        /// should test both.
        /// </summary>
        public const string prjAspNetCore = "{8BB2217D-0F2D-49D1-97BC-3654ED321F3B}";

        public const string prjAspNetCore2 = "{9A19103F-16F7-4668-BE54-9A1E7A4F7556}";
    }
}
