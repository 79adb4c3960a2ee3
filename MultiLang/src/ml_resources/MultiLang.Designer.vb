Option Strict On
Option Explicit On


Namespace ml_resources
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class MultiLang

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MultiLang.MultiLang", GetType(MultiLang).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property _100() As String
            Get
                Return ResourceManager.GetString("_100", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1000() As String
            Get
                Return ResourceManager.GetString("_1000", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1001() As String
            Get
                Return ResourceManager.GetString("_1001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1002() As String
            Get
                Return ResourceManager.GetString("_1002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1003() As String
            Get
                Return ResourceManager.GetString("_1003", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1004() As String
            Get
                Return ResourceManager.GetString("_1004", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1005() As String
            Get
                Return ResourceManager.GetString("_1005", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1009() As String
            Get
                Return ResourceManager.GetString("_1009", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _101() As String
            Get
                Return ResourceManager.GetString("_101", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1011() As String
            Get
                Return ResourceManager.GetString("_1011", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1012() As String
            Get
                Return ResourceManager.GetString("_1012", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1013() As String
            Get
                Return ResourceManager.GetString("_1013", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1014() As String
            Get
                Return ResourceManager.GetString("_1014", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1015() As String
            Get
                Return ResourceManager.GetString("_1015", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1016() As String
            Get
                Return ResourceManager.GetString("_1016", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1017() As String
            Get
                Return ResourceManager.GetString("_1017", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1019() As String
            Get
                Return ResourceManager.GetString("_1019", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _102() As String
            Get
                Return ResourceManager.GetString("_102", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1021() As String
            Get
                Return ResourceManager.GetString("_1021", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _103() As String
            Get
                Return ResourceManager.GetString("_103", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _104() As String
            Get
                Return ResourceManager.GetString("_104", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1041() As String
            Get
                Return ResourceManager.GetString("_1041", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1042() As String
            Get
                Return ResourceManager.GetString("_1042", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1043() As String
            Get
                Return ResourceManager.GetString("_1043", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1044() As String
            Get
                Return ResourceManager.GetString("_1044", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1057() As String
            Get
                Return ResourceManager.GetString("_1057", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _106() As String
            Get
                Return ResourceManager.GetString("_106", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1061() As String
            Get
                Return ResourceManager.GetString("_1061", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1063() As String
            Get
                Return ResourceManager.GetString("_1063", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1064() As String
            Get
                Return ResourceManager.GetString("_1064", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1065() As String
            Get
                Return ResourceManager.GetString("_1065", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1066() As String
            Get
                Return ResourceManager.GetString("_1066", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _107() As String
            Get
                Return ResourceManager.GetString("_107", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _108() As String
            Get
                Return ResourceManager.GetString("_108", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1082() As String
            Get
                Return ResourceManager.GetString("_1082", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1083() As String
            Get
                Return ResourceManager.GetString("_1083", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1084() As String
            Get
                Return ResourceManager.GetString("_1084", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1085() As String
            Get
                Return ResourceManager.GetString("_1085", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1087() As String
            Get
                Return ResourceManager.GetString("_1087", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1088() As String
            Get
                Return ResourceManager.GetString("_1088", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1089() As String
            Get
                Return ResourceManager.GetString("_1089", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _109() As String
            Get
                Return ResourceManager.GetString("_109", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1090() As String
            Get
                Return ResourceManager.GetString("_1090", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1092() As String
            Get
                Return ResourceManager.GetString("_1092", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _110() As String
            Get
                Return ResourceManager.GetString("_110", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1101() As String
            Get
                Return ResourceManager.GetString("_1101", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1103() As String
            Get
                Return ResourceManager.GetString("_1103", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1104() As String
            Get
                Return ResourceManager.GetString("_1104", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1106() As String
            Get
                Return ResourceManager.GetString("_1106", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _111() As String
            Get
                Return ResourceManager.GetString("_111", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1111() As String
            Get
                Return ResourceManager.GetString("_1111", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1113() As String
            Get
                Return ResourceManager.GetString("_1113", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1114() As String
            Get
                Return ResourceManager.GetString("_1114", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1116() As String
            Get
                Return ResourceManager.GetString("_1116", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _112() As String
            Get
                Return ResourceManager.GetString("_112", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _113() As String
            Get
                Return ResourceManager.GetString("_113", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1133() As String
            Get
                Return ResourceManager.GetString("_1133", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1137() As String
            Get
                Return ResourceManager.GetString("_1137", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _114() As String
            Get
                Return ResourceManager.GetString("_114", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1142() As String
            Get
                Return ResourceManager.GetString("_1142", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1143() As String
            Get
                Return ResourceManager.GetString("_1143", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1145() As String
            Get
                Return ResourceManager.GetString("_1145", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1146() As String
            Get
                Return ResourceManager.GetString("_1146", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _115() As String
            Get
                Return ResourceManager.GetString("_115", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1150() As String
            Get
                Return ResourceManager.GetString("_1150", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1151() As String
            Get
                Return ResourceManager.GetString("_1151", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1152() As String
            Get
                Return ResourceManager.GetString("_1152", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1153() As String
            Get
                Return ResourceManager.GetString("_1153", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1154() As String
            Get
                Return ResourceManager.GetString("_1154", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1155() As String
            Get
                Return ResourceManager.GetString("_1155", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1156() As String
            Get
                Return ResourceManager.GetString("_1156", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1157() As String
            Get
                Return ResourceManager.GetString("_1157", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1158() As String
            Get
                Return ResourceManager.GetString("_1158", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1159() As String
            Get
                Return ResourceManager.GetString("_1159", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1160() As String
            Get
                Return ResourceManager.GetString("_1160", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1161() As String
            Get
                Return ResourceManager.GetString("_1161", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1162() As String
            Get
                Return ResourceManager.GetString("_1162", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1163() As String
            Get
                Return ResourceManager.GetString("_1163", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1164() As String
            Get
                Return ResourceManager.GetString("_1164", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1165() As String
            Get
                Return ResourceManager.GetString("_1165", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1166() As String
            Get
                Return ResourceManager.GetString("_1166", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1167() As String
            Get
                Return ResourceManager.GetString("_1167", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1168() As String
            Get
                Return ResourceManager.GetString("_1168", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1169() As String
            Get
                Return ResourceManager.GetString("_1169", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _117() As String
            Get
                Return ResourceManager.GetString("_117", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1170() As String
            Get
                Return ResourceManager.GetString("_1170", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1172() As String
            Get
                Return ResourceManager.GetString("_1172", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1173() As String
            Get
                Return ResourceManager.GetString("_1173", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1174() As String
            Get
                Return ResourceManager.GetString("_1174", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1176() As String
            Get
                Return ResourceManager.GetString("_1176", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1179() As String
            Get
                Return ResourceManager.GetString("_1179", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1180() As String
            Get
                Return ResourceManager.GetString("_1180", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1181() As String
            Get
                Return ResourceManager.GetString("_1181", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1184() As String
            Get
                Return ResourceManager.GetString("_1184", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1185() As String
            Get
                Return ResourceManager.GetString("_1185", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1186() As String
            Get
                Return ResourceManager.GetString("_1186", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1187() As String
            Get
                Return ResourceManager.GetString("_1187", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _119() As String
            Get
                Return ResourceManager.GetString("_119", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1190() As String
            Get
                Return ResourceManager.GetString("_1190", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1193() As String
            Get
                Return ResourceManager.GetString("_1193", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1194() As String
            Get
                Return ResourceManager.GetString("_1194", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1195() As String
            Get
                Return ResourceManager.GetString("_1195", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1196() As String
            Get
                Return ResourceManager.GetString("_1196", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1197() As String
            Get
                Return ResourceManager.GetString("_1197", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1199() As String
            Get
                Return ResourceManager.GetString("_1199", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _121() As String
            Get
                Return ResourceManager.GetString("_121", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1210() As String
            Get
                Return ResourceManager.GetString("_1210", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1211() As String
            Get
                Return ResourceManager.GetString("_1211", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1212() As String
            Get
                Return ResourceManager.GetString("_1212", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1215() As String
            Get
                Return ResourceManager.GetString("_1215", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1217() As String
            Get
                Return ResourceManager.GetString("_1217", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1218() As String
            Get
                Return ResourceManager.GetString("_1218", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1224() As String
            Get
                Return ResourceManager.GetString("_1224", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _123() As String
            Get
                Return ResourceManager.GetString("_123", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1232() As String
            Get
                Return ResourceManager.GetString("_1232", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1234() As String
            Get
                Return ResourceManager.GetString("_1234", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1235() As String
            Get
                Return ResourceManager.GetString("_1235", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1236() As String
            Get
                Return ResourceManager.GetString("_1236", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1237() As String
            Get
                Return ResourceManager.GetString("_1237", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _124() As String
            Get
                Return ResourceManager.GetString("_124", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1241() As String
            Get
                Return ResourceManager.GetString("_1241", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1249() As String
            Get
                Return ResourceManager.GetString("_1249", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _125() As String
            Get
                Return ResourceManager.GetString("_125", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1250() As String
            Get
                Return ResourceManager.GetString("_1250", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1256() As String
            Get
                Return ResourceManager.GetString("_1256", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1257() As String
            Get
                Return ResourceManager.GetString("_1257", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1258() As String
            Get
                Return ResourceManager.GetString("_1258", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1259() As String
            Get
                Return ResourceManager.GetString("_1259", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1260() As String
            Get
                Return ResourceManager.GetString("_1260", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1261() As String
            Get
                Return ResourceManager.GetString("_1261", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1263() As String
            Get
                Return ResourceManager.GetString("_1263", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1265() As String
            Get
                Return ResourceManager.GetString("_1265", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1267() As String
            Get
                Return ResourceManager.GetString("_1267", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1269() As String
            Get
                Return ResourceManager.GetString("_1269", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _127() As String
            Get
                Return ResourceManager.GetString("_127", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1270() As String
            Get
                Return ResourceManager.GetString("_1270", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1271() As String
            Get
                Return ResourceManager.GetString("_1271", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1272() As String
            Get
                Return ResourceManager.GetString("_1272", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1273() As String
            Get
                Return ResourceManager.GetString("_1273", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1274() As String
            Get
                Return ResourceManager.GetString("_1274", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1275() As String
            Get
                Return ResourceManager.GetString("_1275", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1276() As String
            Get
                Return ResourceManager.GetString("_1276", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1277() As String
            Get
                Return ResourceManager.GetString("_1277", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1278() As String
            Get
                Return ResourceManager.GetString("_1278", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1279() As String
            Get
                Return ResourceManager.GetString("_1279", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1280() As String
            Get
                Return ResourceManager.GetString("_1280", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1281() As String
            Get
                Return ResourceManager.GetString("_1281", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1282() As String
            Get
                Return ResourceManager.GetString("_1282", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1303() As String
            Get
                Return ResourceManager.GetString("_1303", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1304() As String
            Get
                Return ResourceManager.GetString("_1304", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1305() As String
            Get
                Return ResourceManager.GetString("_1305", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1306() As String
            Get
                Return ResourceManager.GetString("_1306", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1307() As String
            Get
                Return ResourceManager.GetString("_1307", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1308() As String
            Get
                Return ResourceManager.GetString("_1308", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1309() As String
            Get
                Return ResourceManager.GetString("_1309", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1310() As String
            Get
                Return ResourceManager.GetString("_1310", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1315() As String
            Get
                Return ResourceManager.GetString("_1315", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1316() As String
            Get
                Return ResourceManager.GetString("_1316", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1317() As String
            Get
                Return ResourceManager.GetString("_1317", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1318() As String
            Get
                Return ResourceManager.GetString("_1318", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1319() As String
            Get
                Return ResourceManager.GetString("_1319", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _132() As String
            Get
                Return ResourceManager.GetString("_132", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1320() As String
            Get
                Return ResourceManager.GetString("_1320", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1321() As String
            Get
                Return ResourceManager.GetString("_1321", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1322() As String
            Get
                Return ResourceManager.GetString("_1322", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1323() As String
            Get
                Return ResourceManager.GetString("_1323", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1324() As String
            Get
                Return ResourceManager.GetString("_1324", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1325() As String
            Get
                Return ResourceManager.GetString("_1325", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1326() As String
            Get
                Return ResourceManager.GetString("_1326", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1327() As String
            Get
                Return ResourceManager.GetString("_1327", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1333() As String
            Get
                Return ResourceManager.GetString("_1333", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1334() As String
            Get
                Return ResourceManager.GetString("_1334", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1335() As String
            Get
                Return ResourceManager.GetString("_1335", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1341() As String
            Get
                Return ResourceManager.GetString("_1341", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1344() As String
            Get
                Return ResourceManager.GetString("_1344", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1349() As String
            Get
                Return ResourceManager.GetString("_1349", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1351() As String
            Get
                Return ResourceManager.GetString("_1351", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1352() As String
            Get
                Return ResourceManager.GetString("_1352", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1353() As String
            Get
                Return ResourceManager.GetString("_1353", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1354() As String
            Get
                Return ResourceManager.GetString("_1354", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1355() As String
            Get
                Return ResourceManager.GetString("_1355", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1356() As String
            Get
                Return ResourceManager.GetString("_1356", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1358() As String
            Get
                Return ResourceManager.GetString("_1358", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1359() As String
            Get
                Return ResourceManager.GetString("_1359", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1360() As String
            Get
                Return ResourceManager.GetString("_1360", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1361() As String
            Get
                Return ResourceManager.GetString("_1361", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1362() As String
            Get
                Return ResourceManager.GetString("_1362", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1364() As String
            Get
                Return ResourceManager.GetString("_1364", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1367() As String
            Get
                Return ResourceManager.GetString("_1367", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1368() As String
            Get
                Return ResourceManager.GetString("_1368", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1369() As String
            Get
                Return ResourceManager.GetString("_1369", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1370() As String
            Get
                Return ResourceManager.GetString("_1370", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1371() As String
            Get
                Return ResourceManager.GetString("_1371", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1372() As String
            Get
                Return ResourceManager.GetString("_1372", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1373() As String
            Get
                Return ResourceManager.GetString("_1373", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1374() As String
            Get
                Return ResourceManager.GetString("_1374", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1375() As String
            Get
                Return ResourceManager.GetString("_1375", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1376() As String
            Get
                Return ResourceManager.GetString("_1376", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1377() As String
            Get
                Return ResourceManager.GetString("_1377", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1378() As String
            Get
                Return ResourceManager.GetString("_1378", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1379() As String
            Get
                Return ResourceManager.GetString("_1379", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1380() As String
            Get
                Return ResourceManager.GetString("_1380", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1382() As String
            Get
                Return ResourceManager.GetString("_1382", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1385() As String
            Get
                Return ResourceManager.GetString("_1385", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1386() As String
            Get
                Return ResourceManager.GetString("_1386", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1387() As String
            Get
                Return ResourceManager.GetString("_1387", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1388() As String
            Get
                Return ResourceManager.GetString("_1388", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1389() As String
            Get
                Return ResourceManager.GetString("_1389", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1390() As String
            Get
                Return ResourceManager.GetString("_1390", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1391() As String
            Get
                Return ResourceManager.GetString("_1391", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1392() As String
            Get
                Return ResourceManager.GetString("_1392", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1393() As String
            Get
                Return ResourceManager.GetString("_1393", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1394() As String
            Get
                Return ResourceManager.GetString("_1394", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1395() As String
            Get
                Return ResourceManager.GetString("_1395", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1396() As String
            Get
                Return ResourceManager.GetString("_1396", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1397() As String
            Get
                Return ResourceManager.GetString("_1397", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1398() As String
            Get
                Return ResourceManager.GetString("_1398", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1399() As String
            Get
                Return ResourceManager.GetString("_1399", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1400() As String
            Get
                Return ResourceManager.GetString("_1400", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1401() As String
            Get
                Return ResourceManager.GetString("_1401", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1402() As String
            Get
                Return ResourceManager.GetString("_1402", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1403() As String
            Get
                Return ResourceManager.GetString("_1403", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1406() As String
            Get
                Return ResourceManager.GetString("_1406", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1408() As String
            Get
                Return ResourceManager.GetString("_1408", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1409() As String
            Get
                Return ResourceManager.GetString("_1409", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1414() As String
            Get
                Return ResourceManager.GetString("_1414", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1415() As String
            Get
                Return ResourceManager.GetString("_1415", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1416() As String
            Get
                Return ResourceManager.GetString("_1416", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1417() As String
            Get
                Return ResourceManager.GetString("_1417", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1419() As String
            Get
                Return ResourceManager.GetString("_1419", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _142() As String
            Get
                Return ResourceManager.GetString("_142", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1420() As String
            Get
                Return ResourceManager.GetString("_1420", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1425() As String
            Get
                Return ResourceManager.GetString("_1425", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1428() As String
            Get
                Return ResourceManager.GetString("_1428", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1429() As String
            Get
                Return ResourceManager.GetString("_1429", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _143() As String
            Get
                Return ResourceManager.GetString("_143", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1430() As String
            Get
                Return ResourceManager.GetString("_1430", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1431() As String
            Get
                Return ResourceManager.GetString("_1431", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _144() As String
            Get
                Return ResourceManager.GetString("_144", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _145() As String
            Get
                Return ResourceManager.GetString("_145", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _146() As String
            Get
                Return ResourceManager.GetString("_146", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _147() As String
            Get
                Return ResourceManager.GetString("_147", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _148() As String
            Get
                Return ResourceManager.GetString("_148", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1481() As String
            Get
                Return ResourceManager.GetString("_1481", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1497() As String
            Get
                Return ResourceManager.GetString("_1497", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1498() As String
            Get
                Return ResourceManager.GetString("_1498", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1499() As String
            Get
                Return ResourceManager.GetString("_1499", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1500() As String
            Get
                Return ResourceManager.GetString("_1500", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1501() As String
            Get
                Return ResourceManager.GetString("_1501", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1502() As String
            Get
                Return ResourceManager.GetString("_1502", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1503() As String
            Get
                Return ResourceManager.GetString("_1503", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1504() As String
            Get
                Return ResourceManager.GetString("_1504", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1505() As String
            Get
                Return ResourceManager.GetString("_1505", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1506() As String
            Get
                Return ResourceManager.GetString("_1506", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1507() As String
            Get
                Return ResourceManager.GetString("_1507", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1508() As String
            Get
                Return ResourceManager.GetString("_1508", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1509() As String
            Get
                Return ResourceManager.GetString("_1509", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1510() As String
            Get
                Return ResourceManager.GetString("_1510", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1512() As String
            Get
                Return ResourceManager.GetString("_1512", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1514() As String
            Get
                Return ResourceManager.GetString("_1514", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1515() As String
            Get
                Return ResourceManager.GetString("_1515", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1516() As String
            Get
                Return ResourceManager.GetString("_1516", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1527() As String
            Get
                Return ResourceManager.GetString("_1527", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1532() As String
            Get
                Return ResourceManager.GetString("_1532", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1533() As String
            Get
                Return ResourceManager.GetString("_1533", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1534() As String
            Get
                Return ResourceManager.GetString("_1534", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1535() As String
            Get
                Return ResourceManager.GetString("_1535", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1536() As String
            Get
                Return ResourceManager.GetString("_1536", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1539() As String
            Get
                Return ResourceManager.GetString("_1539", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _154() As String
            Get
                Return ResourceManager.GetString("_154", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1540() As String
            Get
                Return ResourceManager.GetString("_1540", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1541() As String
            Get
                Return ResourceManager.GetString("_1541", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1542() As String
            Get
                Return ResourceManager.GetString("_1542", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1543() As String
            Get
                Return ResourceManager.GetString("_1543", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1545() As String
            Get
                Return ResourceManager.GetString("_1545", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1546() As String
            Get
                Return ResourceManager.GetString("_1546", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1547() As String
            Get
                Return ResourceManager.GetString("_1547", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1549() As String
            Get
                Return ResourceManager.GetString("_1549", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _155() As String
            Get
                Return ResourceManager.GetString("_155", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1550() As String
            Get
                Return ResourceManager.GetString("_1550", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1551() As String
            Get
                Return ResourceManager.GetString("_1551", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1552() As String
            Get
                Return ResourceManager.GetString("_1552", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1553() As String
            Get
                Return ResourceManager.GetString("_1553", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1554() As String
            Get
                Return ResourceManager.GetString("_1554", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1555() As String
            Get
                Return ResourceManager.GetString("_1555", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1564() As String
            Get
                Return ResourceManager.GetString("_1564", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1565() As String
            Get
                Return ResourceManager.GetString("_1565", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1568() As String
            Get
                Return ResourceManager.GetString("_1568", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1569() As String
            Get
                Return ResourceManager.GetString("_1569", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _157() As String
            Get
                Return ResourceManager.GetString("_157", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1570() As String
            Get
                Return ResourceManager.GetString("_1570", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1585() As String
            Get
                Return ResourceManager.GetString("_1585", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _159() As String
            Get
                Return ResourceManager.GetString("_159", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _160() As String
            Get
                Return ResourceManager.GetString("_160", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1606() As String
            Get
                Return ResourceManager.GetString("_1606", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1608() As String
            Get
                Return ResourceManager.GetString("_1608", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _161() As String
            Get
                Return ResourceManager.GetString("_161", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1610() As String
            Get
                Return ResourceManager.GetString("_1610", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1611() As String
            Get
                Return ResourceManager.GetString("_1611", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1616() As String
            Get
                Return ResourceManager.GetString("_1616", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1617() As String
            Get
                Return ResourceManager.GetString("_1617", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1625() As String
            Get
                Return ResourceManager.GetString("_1625", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1626() As String
            Get
                Return ResourceManager.GetString("_1626", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1627() As String
            Get
                Return ResourceManager.GetString("_1627", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1628() As String
            Get
                Return ResourceManager.GetString("_1628", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _163() As String
            Get
                Return ResourceManager.GetString("_163", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1637() As String
            Get
                Return ResourceManager.GetString("_1637", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1638() As String
            Get
                Return ResourceManager.GetString("_1638", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1639() As String
            Get
                Return ResourceManager.GetString("_1639", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _164() As String
            Get
                Return ResourceManager.GetString("_164", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1640() As String
            Get
                Return ResourceManager.GetString("_1640", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1641() As String
            Get
                Return ResourceManager.GetString("_1641", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1642() As String
            Get
                Return ResourceManager.GetString("_1642", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1643() As String
            Get
                Return ResourceManager.GetString("_1643", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1644() As String
            Get
                Return ResourceManager.GetString("_1644", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1648() As String
            Get
                Return ResourceManager.GetString("_1648", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1649() As String
            Get
                Return ResourceManager.GetString("_1649", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _165() As String
            Get
                Return ResourceManager.GetString("_165", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1650() As String
            Get
                Return ResourceManager.GetString("_1650", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1651() As String
            Get
                Return ResourceManager.GetString("_1651", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1652() As String
            Get
                Return ResourceManager.GetString("_1652", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1653() As String
            Get
                Return ResourceManager.GetString("_1653", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1655() As String
            Get
                Return ResourceManager.GetString("_1655", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1656() As String
            Get
                Return ResourceManager.GetString("_1656", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1658() As String
            Get
                Return ResourceManager.GetString("_1658", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _166() As String
            Get
                Return ResourceManager.GetString("_166", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1662() As String
            Get
                Return ResourceManager.GetString("_1662", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1663() As String
            Get
                Return ResourceManager.GetString("_1663", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1664() As String
            Get
                Return ResourceManager.GetString("_1664", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1665() As String
            Get
                Return ResourceManager.GetString("_1665", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1666() As String
            Get
                Return ResourceManager.GetString("_1666", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1667() As String
            Get
                Return ResourceManager.GetString("_1667", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1668() As String
            Get
                Return ResourceManager.GetString("_1668", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1669() As String
            Get
                Return ResourceManager.GetString("_1669", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _169() As String
            Get
                Return ResourceManager.GetString("_169", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1690() As String
            Get
                Return ResourceManager.GetString("_1690", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _170() As String
            Get
                Return ResourceManager.GetString("_170", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _171() As String
            Get
                Return ResourceManager.GetString("_171", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1717() As String
            Get
                Return ResourceManager.GetString("_1717", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1718() As String
            Get
                Return ResourceManager.GetString("_1718", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1719() As String
            Get
                Return ResourceManager.GetString("_1719", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _172() As String
            Get
                Return ResourceManager.GetString("_172", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _173() As String
            Get
                Return ResourceManager.GetString("_173", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1731() As String
            Get
                Return ResourceManager.GetString("_1731", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1732() As String
            Get
                Return ResourceManager.GetString("_1732", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1733() As String
            Get
                Return ResourceManager.GetString("_1733", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1735() As String
            Get
                Return ResourceManager.GetString("_1735", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1736() As String
            Get
                Return ResourceManager.GetString("_1736", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1737() As String
            Get
                Return ResourceManager.GetString("_1737", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _174() As String
            Get
                Return ResourceManager.GetString("_174", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _175() As String
            Get
                Return ResourceManager.GetString("_175", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _176() As String
            Get
                Return ResourceManager.GetString("_176", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _177() As String
            Get
                Return ResourceManager.GetString("_177", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _178() As String
            Get
                Return ResourceManager.GetString("_178", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1799() As String
            Get
                Return ResourceManager.GetString("_1799", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _180() As String
            Get
                Return ResourceManager.GetString("_180", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _182() As String
            Get
                Return ResourceManager.GetString("_182", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _183() As String
            Get
                Return ResourceManager.GetString("_183", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _184() As String
            Get
                Return ResourceManager.GetString("_184", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _185() As String
            Get
                Return ResourceManager.GetString("_185", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1856() As String
            Get
                Return ResourceManager.GetString("_1856", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1857() As String
            Get
                Return ResourceManager.GetString("_1857", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1858() As String
            Get
                Return ResourceManager.GetString("_1858", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1859() As String
            Get
                Return ResourceManager.GetString("_1859", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _186() As String
            Get
                Return ResourceManager.GetString("_186", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1869() As String
            Get
                Return ResourceManager.GetString("_1869", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1870() As String
            Get
                Return ResourceManager.GetString("_1870", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1871() As String
            Get
                Return ResourceManager.GetString("_1871", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1872() As String
            Get
                Return ResourceManager.GetString("_1872", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1873() As String
            Get
                Return ResourceManager.GetString("_1873", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1874() As String
            Get
                Return ResourceManager.GetString("_1874", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1875() As String
            Get
                Return ResourceManager.GetString("_1875", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1876() As String
            Get
                Return ResourceManager.GetString("_1876", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1880() As String
            Get
                Return ResourceManager.GetString("_1880", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1881() As String
            Get
                Return ResourceManager.GetString("_1881", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1882() As String
            Get
                Return ResourceManager.GetString("_1882", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1883() As String
            Get
                Return ResourceManager.GetString("_1883", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1885() As String
            Get
                Return ResourceManager.GetString("_1885", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1889() As String
            Get
                Return ResourceManager.GetString("_1889", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _189() As String
            Get
                Return ResourceManager.GetString("_189", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1890() As String
            Get
                Return ResourceManager.GetString("_1890", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1891() As String
            Get
                Return ResourceManager.GetString("_1891", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1892() As String
            Get
                Return ResourceManager.GetString("_1892", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1893() As String
            Get
                Return ResourceManager.GetString("_1893", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1894() As String
            Get
                Return ResourceManager.GetString("_1894", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1895() As String
            Get
                Return ResourceManager.GetString("_1895", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1896() As String
            Get
                Return ResourceManager.GetString("_1896", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1897() As String
            Get
                Return ResourceManager.GetString("_1897", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1898() As String
            Get
                Return ResourceManager.GetString("_1898", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1899() As String
            Get
                Return ResourceManager.GetString("_1899", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _190() As String
            Get
                Return ResourceManager.GetString("_190", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1900() As String
            Get
                Return ResourceManager.GetString("_1900", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1901() As String
            Get
                Return ResourceManager.GetString("_1901", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1902() As String
            Get
                Return ResourceManager.GetString("_1902", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1903() As String
            Get
                Return ResourceManager.GetString("_1903", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1904() As String
            Get
                Return ResourceManager.GetString("_1904", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1905() As String
            Get
                Return ResourceManager.GetString("_1905", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1909() As String
            Get
                Return ResourceManager.GetString("_1909", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _191() As String
            Get
                Return ResourceManager.GetString("_191", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1914() As String
            Get
                Return ResourceManager.GetString("_1914", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1915() As String
            Get
                Return ResourceManager.GetString("_1915", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1916() As String
            Get
                Return ResourceManager.GetString("_1916", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1917() As String
            Get
                Return ResourceManager.GetString("_1917", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1918() As String
            Get
                Return ResourceManager.GetString("_1918", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1919() As String
            Get
                Return ResourceManager.GetString("_1919", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _192() As String
            Get
                Return ResourceManager.GetString("_192", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1920() As String
            Get
                Return ResourceManager.GetString("_1920", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1921() As String
            Get
                Return ResourceManager.GetString("_1921", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1922() As String
            Get
                Return ResourceManager.GetString("_1922", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1923() As String
            Get
                Return ResourceManager.GetString("_1923", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _1924() As String
            Get
                Return ResourceManager.GetString("_1924", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _193() As String
            Get
                Return ResourceManager.GetString("_193", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _195() As String
            Get
                Return ResourceManager.GetString("_195", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _198() As String
            Get
                Return ResourceManager.GetString("_198", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _199() As String
            Get
                Return ResourceManager.GetString("_199", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2() As String
            Get
                Return ResourceManager.GetString("_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _200() As String
            Get
                Return ResourceManager.GetString("_200", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _201() As String
            Get
                Return ResourceManager.GetString("_201", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _202() As String
            Get
                Return ResourceManager.GetString("_202", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _21() As String
            Get
                Return ResourceManager.GetString("_21", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2136() As String
            Get
                Return ResourceManager.GetString("_2136", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2137() As String
            Get
                Return ResourceManager.GetString("_2137", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2138() As String
            Get
                Return ResourceManager.GetString("_2138", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2141() As String
            Get
                Return ResourceManager.GetString("_2141", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2142() As String
            Get
                Return ResourceManager.GetString("_2142", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2143() As String
            Get
                Return ResourceManager.GetString("_2143", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _215() As String
            Get
                Return ResourceManager.GetString("_215", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2179() As String
            Get
                Return ResourceManager.GetString("_2179", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2180() As String
            Get
                Return ResourceManager.GetString("_2180", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2181() As String
            Get
                Return ResourceManager.GetString("_2181", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2182() As String
            Get
                Return ResourceManager.GetString("_2182", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2183() As String
            Get
                Return ResourceManager.GetString("_2183", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2184() As String
            Get
                Return ResourceManager.GetString("_2184", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2185() As String
            Get
                Return ResourceManager.GetString("_2185", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2186() As String
            Get
                Return ResourceManager.GetString("_2186", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2187() As String
            Get
                Return ResourceManager.GetString("_2187", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2189() As String
            Get
                Return ResourceManager.GetString("_2189", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2190() As String
            Get
                Return ResourceManager.GetString("_2190", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _220() As String
            Get
                Return ResourceManager.GetString("_220", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2206() As String
            Get
                Return ResourceManager.GetString("_2206", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2207() As String
            Get
                Return ResourceManager.GetString("_2207", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2208() As String
            Get
                Return ResourceManager.GetString("_2208", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _221() As String
            Get
                Return ResourceManager.GetString("_221", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2211() As String
            Get
                Return ResourceManager.GetString("_2211", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _222() As String
            Get
                Return ResourceManager.GetString("_222", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _223() As String
            Get
                Return ResourceManager.GetString("_223", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _224() As String
            Get
                Return ResourceManager.GetString("_224", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _225() As String
            Get
                Return ResourceManager.GetString("_225", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _228() As String
            Get
                Return ResourceManager.GetString("_228", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _229() As String
            Get
                Return ResourceManager.GetString("_229", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _230() As String
            Get
                Return ResourceManager.GetString("_230", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _231() As String
            Get
                Return ResourceManager.GetString("_231", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _232() As String
            Get
                Return ResourceManager.GetString("_232", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _233() As String
            Get
                Return ResourceManager.GetString("_233", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _234() As String
            Get
                Return ResourceManager.GetString("_234", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _235() As String
            Get
                Return ResourceManager.GetString("_235", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _236() As String
            Get
                Return ResourceManager.GetString("_236", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _238() As String
            Get
                Return ResourceManager.GetString("_238", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _239() As String
            Get
                Return ResourceManager.GetString("_239", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _242() As String
            Get
                Return ResourceManager.GetString("_242", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _245() As String
            Get
                Return ResourceManager.GetString("_245", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _246() As String
            Get
                Return ResourceManager.GetString("_246", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _247() As String
            Get
                Return ResourceManager.GetString("_247", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _248() As String
            Get
                Return ResourceManager.GetString("_248", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _249() As String
            Get
                Return ResourceManager.GetString("_249", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _25() As String
            Get
                Return ResourceManager.GetString("_25", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _253() As String
            Get
                Return ResourceManager.GetString("_253", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _255() As String
            Get
                Return ResourceManager.GetString("_255", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _266() As String
            Get
                Return ResourceManager.GetString("_266", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _269() As String
            Get
                Return ResourceManager.GetString("_269", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _27() As String
            Get
                Return ResourceManager.GetString("_27", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _272() As String
            Get
                Return ResourceManager.GetString("_272", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _273() As String
            Get
                Return ResourceManager.GetString("_273", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _276() As String
            Get
                Return ResourceManager.GetString("_276", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _277() As String
            Get
                Return ResourceManager.GetString("_277", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _278() As String
            Get
                Return ResourceManager.GetString("_278", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _279() As String
            Get
                Return ResourceManager.GetString("_279", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _282() As String
            Get
                Return ResourceManager.GetString("_282", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _284() As String
            Get
                Return ResourceManager.GetString("_284", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _285() As String
            Get
                Return ResourceManager.GetString("_285", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _286() As String
            Get
                Return ResourceManager.GetString("_286", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _288() As String
            Get
                Return ResourceManager.GetString("_288", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _289() As String
            Get
                Return ResourceManager.GetString("_289", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _290() As String
            Get
                Return ResourceManager.GetString("_290", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _291() As String
            Get
                Return ResourceManager.GetString("_291", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2918() As String
            Get
                Return ResourceManager.GetString("_2918", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _2919() As String
            Get
                Return ResourceManager.GetString("_2919", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _292() As String
            Get
                Return ResourceManager.GetString("_292", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _293() As String
            Get
                Return ResourceManager.GetString("_293", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _294() As String
            Get
                Return ResourceManager.GetString("_294", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _297() As String
            Get
                Return ResourceManager.GetString("_297", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _298() As String
            Get
                Return ResourceManager.GetString("_298", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3() As String
            Get
                Return ResourceManager.GetString("_3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _301() As String
            Get
                Return ResourceManager.GetString("_301", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _303() As String
            Get
                Return ResourceManager.GetString("_303", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _306() As String
            Get
                Return ResourceManager.GetString("_306", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _307() As String
            Get
                Return ResourceManager.GetString("_307", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _308() As String
            Get
                Return ResourceManager.GetString("_308", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _31() As String
            Get
                Return ResourceManager.GetString("_31", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _317() As String
            Get
                Return ResourceManager.GetString("_317", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _318() As String
            Get
                Return ResourceManager.GetString("_318", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _32() As String
            Get
                Return ResourceManager.GetString("_32", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _321() As String
            Get
                Return ResourceManager.GetString("_321", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _322() As String
            Get
                Return ResourceManager.GetString("_322", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _323() As String
            Get
                Return ResourceManager.GetString("_323", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _326() As String
            Get
                Return ResourceManager.GetString("_326", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _329() As String
            Get
                Return ResourceManager.GetString("_329", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _33() As String
            Get
                Return ResourceManager.GetString("_33", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _330() As String
            Get
                Return ResourceManager.GetString("_330", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _331() As String
            Get
                Return ResourceManager.GetString("_331", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _332() As String
            Get
                Return ResourceManager.GetString("_332", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _333() As String
            Get
                Return ResourceManager.GetString("_333", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _337() As String
            Get
                Return ResourceManager.GetString("_337", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _338() As String
            Get
                Return ResourceManager.GetString("_338", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _34() As String
            Get
                Return ResourceManager.GetString("_34", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _344() As String
            Get
                Return ResourceManager.GetString("_344", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _345() As String
            Get
                Return ResourceManager.GetString("_345", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _346() As String
            Get
                Return ResourceManager.GetString("_346", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _347() As String
            Get
                Return ResourceManager.GetString("_347", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _348() As String
            Get
                Return ResourceManager.GetString("_348", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _355() As String
            Get
                Return ResourceManager.GetString("_355", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _356() As String
            Get
                Return ResourceManager.GetString("_356", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _36() As String
            Get
                Return ResourceManager.GetString("_36", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _364() As String
            Get
                Return ResourceManager.GetString("_364", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3650() As String
            Get
                Return ResourceManager.GetString("_3650", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3651() As String
            Get
                Return ResourceManager.GetString("_3651", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3652() As String
            Get
                Return ResourceManager.GetString("_3652", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3653() As String
            Get
                Return ResourceManager.GetString("_3653", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3654() As String
            Get
                Return ResourceManager.GetString("_3654", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3655() As String
            Get
                Return ResourceManager.GetString("_3655", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3656() As String
            Get
                Return ResourceManager.GetString("_3656", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3657() As String
            Get
                Return ResourceManager.GetString("_3657", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3658() As String
            Get
                Return ResourceManager.GetString("_3658", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _366() As String
            Get
                Return ResourceManager.GetString("_366", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3660() As String
            Get
                Return ResourceManager.GetString("_3660", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3661() As String
            Get
                Return ResourceManager.GetString("_3661", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3662() As String
            Get
                Return ResourceManager.GetString("_3662", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3663() As String
            Get
                Return ResourceManager.GetString("_3663", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3664() As String
            Get
                Return ResourceManager.GetString("_3664", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3665() As String
            Get
                Return ResourceManager.GetString("_3665", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3666() As String
            Get
                Return ResourceManager.GetString("_3666", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3667() As String
            Get
                Return ResourceManager.GetString("_3667", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3668() As String
            Get
                Return ResourceManager.GetString("_3668", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3669() As String
            Get
                Return ResourceManager.GetString("_3669", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3672() As String
            Get
                Return ResourceManager.GetString("_3672", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3674() As String
            Get
                Return ResourceManager.GetString("_3674", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3675() As String
            Get
                Return ResourceManager.GetString("_3675", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3676() As String
            Get
                Return ResourceManager.GetString("_3676", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3677() As String
            Get
                Return ResourceManager.GetString("_3677", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3678() As String
            Get
                Return ResourceManager.GetString("_3678", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3679() As String
            Get
                Return ResourceManager.GetString("_3679", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3680() As String
            Get
                Return ResourceManager.GetString("_3680", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3681() As String
            Get
                Return ResourceManager.GetString("_3681", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3682() As String
            Get
                Return ResourceManager.GetString("_3682", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3683() As String
            Get
                Return ResourceManager.GetString("_3683", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3684() As String
            Get
                Return ResourceManager.GetString("_3684", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3685() As String
            Get
                Return ResourceManager.GetString("_3685", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3686() As String
            Get
                Return ResourceManager.GetString("_3686", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3692() As String
            Get
                Return ResourceManager.GetString("_3692", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3693() As String
            Get
                Return ResourceManager.GetString("_3693", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3694() As String
            Get
                Return ResourceManager.GetString("_3694", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3695() As String
            Get
                Return ResourceManager.GetString("_3695", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3696() As String
            Get
                Return ResourceManager.GetString("_3696", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3697() As String
            Get
                Return ResourceManager.GetString("_3697", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3698() As String
            Get
                Return ResourceManager.GetString("_3698", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3699() As String
            Get
                Return ResourceManager.GetString("_3699", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _37() As String
            Get
                Return ResourceManager.GetString("_37", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3700() As String
            Get
                Return ResourceManager.GetString("_3700", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3701() As String
            Get
                Return ResourceManager.GetString("_3701", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3702() As String
            Get
                Return ResourceManager.GetString("_3702", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3716() As String
            Get
                Return ResourceManager.GetString("_3716", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _377() As String
            Get
                Return ResourceManager.GetString("_377", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _378() As String
            Get
                Return ResourceManager.GetString("_378", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3786() As String
            Get
                Return ResourceManager.GetString("_3786", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3787() As String
            Get
                Return ResourceManager.GetString("_3787", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3793() As String
            Get
                Return ResourceManager.GetString("_3793", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3794() As String
            Get
                Return ResourceManager.GetString("_3794", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3795() As String
            Get
                Return ResourceManager.GetString("_3795", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3796() As String
            Get
                Return ResourceManager.GetString("_3796", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3797() As String
            Get
                Return ResourceManager.GetString("_3797", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3798() As String
            Get
                Return ResourceManager.GetString("_3798", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3799() As String
            Get
                Return ResourceManager.GetString("_3799", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _38() As String
            Get
                Return ResourceManager.GetString("_38", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3800() As String
            Get
                Return ResourceManager.GetString("_3800", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3801() As String
            Get
                Return ResourceManager.GetString("_3801", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3802() As String
            Get
                Return ResourceManager.GetString("_3802", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3829() As String
            Get
                Return ResourceManager.GetString("_3829", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3830() As String
            Get
                Return ResourceManager.GetString("_3830", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3832() As String
            Get
                Return ResourceManager.GetString("_3832", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3833() As String
            Get
                Return ResourceManager.GetString("_3833", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3834() As String
            Get
                Return ResourceManager.GetString("_3834", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3837() As String
            Get
                Return ResourceManager.GetString("_3837", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3838() As String
            Get
                Return ResourceManager.GetString("_3838", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3839() As String
            Get
                Return ResourceManager.GetString("_3839", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3842() As String
            Get
                Return ResourceManager.GetString("_3842", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3843() As String
            Get
                Return ResourceManager.GetString("_3843", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3847() As String
            Get
                Return ResourceManager.GetString("_3847", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3848() As String
            Get
                Return ResourceManager.GetString("_3848", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3849() As String
            Get
                Return ResourceManager.GetString("_3849", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3850() As String
            Get
                Return ResourceManager.GetString("_3850", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3852() As String
            Get
                Return ResourceManager.GetString("_3852", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3853() As String
            Get
                Return ResourceManager.GetString("_3853", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3854() As String
            Get
                Return ResourceManager.GetString("_3854", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3855() As String
            Get
                Return ResourceManager.GetString("_3855", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3856() As String
            Get
                Return ResourceManager.GetString("_3856", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3857() As String
            Get
                Return ResourceManager.GetString("_3857", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3858() As String
            Get
                Return ResourceManager.GetString("_3858", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3859() As String
            Get
                Return ResourceManager.GetString("_3859", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3860() As String
            Get
                Return ResourceManager.GetString("_3860", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3861() As String
            Get
                Return ResourceManager.GetString("_3861", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3862() As String
            Get
                Return ResourceManager.GetString("_3862", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3863() As String
            Get
                Return ResourceManager.GetString("_3863", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3864() As String
            Get
                Return ResourceManager.GetString("_3864", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3865() As String
            Get
                Return ResourceManager.GetString("_3865", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3868() As String
            Get
                Return ResourceManager.GetString("_3868", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _387() As String
            Get
                Return ResourceManager.GetString("_387", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3870() As String
            Get
                Return ResourceManager.GetString("_3870", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3871() As String
            Get
                Return ResourceManager.GetString("_3871", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3872() As String
            Get
                Return ResourceManager.GetString("_3872", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3873() As String
            Get
                Return ResourceManager.GetString("_3873", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3877() As String
            Get
                Return ResourceManager.GetString("_3877", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3879() As String
            Get
                Return ResourceManager.GetString("_3879", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _388() As String
            Get
                Return ResourceManager.GetString("_388", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3880() As String
            Get
                Return ResourceManager.GetString("_3880", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3881() As String
            Get
                Return ResourceManager.GetString("_3881", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3883() As String
            Get
                Return ResourceManager.GetString("_3883", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3884() As String
            Get
                Return ResourceManager.GetString("_3884", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3885() As String
            Get
                Return ResourceManager.GetString("_3885", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3889() As String
            Get
                Return ResourceManager.GetString("_3889", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3890() As String
            Get
                Return ResourceManager.GetString("_3890", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3891() As String
            Get
                Return ResourceManager.GetString("_3891", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3892() As String
            Get
                Return ResourceManager.GetString("_3892", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3893() As String
            Get
                Return ResourceManager.GetString("_3893", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3894() As String
            Get
                Return ResourceManager.GetString("_3894", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3896() As String
            Get
                Return ResourceManager.GetString("_3896", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3897() As String
            Get
                Return ResourceManager.GetString("_3897", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3898() As String
            Get
                Return ResourceManager.GetString("_3898", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3899() As String
            Get
                Return ResourceManager.GetString("_3899", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _39() As String
            Get
                Return ResourceManager.GetString("_39", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3900() As String
            Get
                Return ResourceManager.GetString("_3900", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3901() As String
            Get
                Return ResourceManager.GetString("_3901", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3902() As String
            Get
                Return ResourceManager.GetString("_3902", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3903() As String
            Get
                Return ResourceManager.GetString("_3903", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3904() As String
            Get
                Return ResourceManager.GetString("_3904", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3907() As String
            Get
                Return ResourceManager.GetString("_3907", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _391() As String
            Get
                Return ResourceManager.GetString("_391", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3910() As String
            Get
                Return ResourceManager.GetString("_3910", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3911() As String
            Get
                Return ResourceManager.GetString("_3911", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3912() As String
            Get
                Return ResourceManager.GetString("_3912", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3913() As String
            Get
                Return ResourceManager.GetString("_3913", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3946() As String
            Get
                Return ResourceManager.GetString("_3946", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3947() As String
            Get
                Return ResourceManager.GetString("_3947", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3948() As String
            Get
                Return ResourceManager.GetString("_3948", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3949() As String
            Get
                Return ResourceManager.GetString("_3949", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3951() As String
            Get
                Return ResourceManager.GetString("_3951", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3952() As String
            Get
                Return ResourceManager.GetString("_3952", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3953() As String
            Get
                Return ResourceManager.GetString("_3953", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3954() As String
            Get
                Return ResourceManager.GetString("_3954", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3955() As String
            Get
                Return ResourceManager.GetString("_3955", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3956() As String
            Get
                Return ResourceManager.GetString("_3956", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3957() As String
            Get
                Return ResourceManager.GetString("_3957", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3958() As String
            Get
                Return ResourceManager.GetString("_3958", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3959() As String
            Get
                Return ResourceManager.GetString("_3959", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _396() As String
            Get
                Return ResourceManager.GetString("_396", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3960() As String
            Get
                Return ResourceManager.GetString("_3960", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3961() As String
            Get
                Return ResourceManager.GetString("_3961", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3962() As String
            Get
                Return ResourceManager.GetString("_3962", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3963() As String
            Get
                Return ResourceManager.GetString("_3963", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3964() As String
            Get
                Return ResourceManager.GetString("_3964", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3965() As String
            Get
                Return ResourceManager.GetString("_3965", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3966() As String
            Get
                Return ResourceManager.GetString("_3966", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3967() As String
            Get
                Return ResourceManager.GetString("_3967", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3968() As String
            Get
                Return ResourceManager.GetString("_3968", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3969() As String
            Get
                Return ResourceManager.GetString("_3969", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _397() As String
            Get
                Return ResourceManager.GetString("_397", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3970() As String
            Get
                Return ResourceManager.GetString("_3970", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3971() As String
            Get
                Return ResourceManager.GetString("_3971", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3972() As String
            Get
                Return ResourceManager.GetString("_3972", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3973() As String
            Get
                Return ResourceManager.GetString("_3973", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3974() As String
            Get
                Return ResourceManager.GetString("_3974", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3975() As String
            Get
                Return ResourceManager.GetString("_3975", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3976() As String
            Get
                Return ResourceManager.GetString("_3976", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3977() As String
            Get
                Return ResourceManager.GetString("_3977", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3978() As String
            Get
                Return ResourceManager.GetString("_3978", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3979() As String
            Get
                Return ResourceManager.GetString("_3979", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3980() As String
            Get
                Return ResourceManager.GetString("_3980", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3981() As String
            Get
                Return ResourceManager.GetString("_3981", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3982() As String
            Get
                Return ResourceManager.GetString("_3982", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3983() As String
            Get
                Return ResourceManager.GetString("_3983", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3984() As String
            Get
                Return ResourceManager.GetString("_3984", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3985() As String
            Get
                Return ResourceManager.GetString("_3985", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3986() As String
            Get
                Return ResourceManager.GetString("_3986", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3987() As String
            Get
                Return ResourceManager.GetString("_3987", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3988() As String
            Get
                Return ResourceManager.GetString("_3988", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3989() As String
            Get
                Return ResourceManager.GetString("_3989", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _399() As String
            Get
                Return ResourceManager.GetString("_399", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3990() As String
            Get
                Return ResourceManager.GetString("_3990", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3991() As String
            Get
                Return ResourceManager.GetString("_3991", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3992() As String
            Get
                Return ResourceManager.GetString("_3992", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3993() As String
            Get
                Return ResourceManager.GetString("_3993", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3996() As String
            Get
                Return ResourceManager.GetString("_3996", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3997() As String
            Get
                Return ResourceManager.GetString("_3997", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3998() As String
            Get
                Return ResourceManager.GetString("_3998", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _3999() As String
            Get
                Return ResourceManager.GetString("_3999", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4() As String
            Get
                Return ResourceManager.GetString("_4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _40() As String
            Get
                Return ResourceManager.GetString("_40", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4000() As String
            Get
                Return ResourceManager.GetString("_4000", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4001() As String
            Get
                Return ResourceManager.GetString("_4001", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4002() As String
            Get
                Return ResourceManager.GetString("_4002", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4003() As String
            Get
                Return ResourceManager.GetString("_4003", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4004() As String
            Get
                Return ResourceManager.GetString("_4004", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4005() As String
            Get
                Return ResourceManager.GetString("_4005", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4006() As String
            Get
                Return ResourceManager.GetString("_4006", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4007() As String
            Get
                Return ResourceManager.GetString("_4007", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4008() As String
            Get
                Return ResourceManager.GetString("_4008", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4009() As String
            Get
                Return ResourceManager.GetString("_4009", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _401() As String
            Get
                Return ResourceManager.GetString("_401", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4010() As String
            Get
                Return ResourceManager.GetString("_4010", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4011() As String
            Get
                Return ResourceManager.GetString("_4011", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4012() As String
            Get
                Return ResourceManager.GetString("_4012", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4013() As String
            Get
                Return ResourceManager.GetString("_4013", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4014() As String
            Get
                Return ResourceManager.GetString("_4014", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4015() As String
            Get
                Return ResourceManager.GetString("_4015", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4016() As String
            Get
                Return ResourceManager.GetString("_4016", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4017() As String
            Get
                Return ResourceManager.GetString("_4017", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4018() As String
            Get
                Return ResourceManager.GetString("_4018", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4019() As String
            Get
                Return ResourceManager.GetString("_4019", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4020() As String
            Get
                Return ResourceManager.GetString("_4020", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4021() As String
            Get
                Return ResourceManager.GetString("_4021", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4022() As String
            Get
                Return ResourceManager.GetString("_4022", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4023() As String
            Get
                Return ResourceManager.GetString("_4023", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4024() As String
            Get
                Return ResourceManager.GetString("_4024", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4025() As String
            Get
                Return ResourceManager.GetString("_4025", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4026() As String
            Get
                Return ResourceManager.GetString("_4026", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4027() As String
            Get
                Return ResourceManager.GetString("_4027", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4028() As String
            Get
                Return ResourceManager.GetString("_4028", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4029() As String
            Get
                Return ResourceManager.GetString("_4029", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4030() As String
            Get
                Return ResourceManager.GetString("_4030", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _4031() As String
            Get
                Return ResourceManager.GetString("_4031", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _408() As String
            Get
                Return ResourceManager.GetString("_408", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _417() As String
            Get
                Return ResourceManager.GetString("_417", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _419() As String
            Get
                Return ResourceManager.GetString("_419", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _42() As String
            Get
                Return ResourceManager.GetString("_42", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _422() As String
            Get
                Return ResourceManager.GetString("_422", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _423() As String
            Get
                Return ResourceManager.GetString("_423", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _43() As String
            Get
                Return ResourceManager.GetString("_43", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _437() As String
            Get
                Return ResourceManager.GetString("_437", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _438() As String
            Get
                Return ResourceManager.GetString("_438", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _439() As String
            Get
                Return ResourceManager.GetString("_439", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _44() As String
            Get
                Return ResourceManager.GetString("_44", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _440() As String
            Get
                Return ResourceManager.GetString("_440", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _444() As String
            Get
                Return ResourceManager.GetString("_444", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _449() As String
            Get
                Return ResourceManager.GetString("_449", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _45() As String
            Get
                Return ResourceManager.GetString("_45", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _453() As String
            Get
                Return ResourceManager.GetString("_453", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _455() As String
            Get
                Return ResourceManager.GetString("_455", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _456() As String
            Get
                Return ResourceManager.GetString("_456", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _462() As String
            Get
                Return ResourceManager.GetString("_462", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _463() As String
            Get
                Return ResourceManager.GetString("_463", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _464() As String
            Get
                Return ResourceManager.GetString("_464", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _465() As String
            Get
                Return ResourceManager.GetString("_465", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _492() As String
            Get
                Return ResourceManager.GetString("_492", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _493() As String
            Get
                Return ResourceManager.GetString("_493", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _494() As String
            Get
                Return ResourceManager.GetString("_494", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _497() As String
            Get
                Return ResourceManager.GetString("_497", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _498() As String
            Get
                Return ResourceManager.GetString("_498", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _5() As String
            Get
                Return ResourceManager.GetString("_5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _503() As String
            Get
                Return ResourceManager.GetString("_503", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _508() As String
            Get
                Return ResourceManager.GetString("_508", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _510() As String
            Get
                Return ResourceManager.GetString("_510", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _511() As String
            Get
                Return ResourceManager.GetString("_511", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _512() As String
            Get
                Return ResourceManager.GetString("_512", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _518() As String
            Get
                Return ResourceManager.GetString("_518", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _519() As String
            Get
                Return ResourceManager.GetString("_519", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _52() As String
            Get
                Return ResourceManager.GetString("_52", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _520() As String
            Get
                Return ResourceManager.GetString("_520", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _521() As String
            Get
                Return ResourceManager.GetString("_521", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _522() As String
            Get
                Return ResourceManager.GetString("_522", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _523() As String
            Get
                Return ResourceManager.GetString("_523", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _524() As String
            Get
                Return ResourceManager.GetString("_524", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _528() As String
            Get
                Return ResourceManager.GetString("_528", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _529() As String
            Get
                Return ResourceManager.GetString("_529", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _530() As String
            Get
                Return ResourceManager.GetString("_530", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _531() As String
            Get
                Return ResourceManager.GetString("_531", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _532() As String
            Get
                Return ResourceManager.GetString("_532", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _533() As String
            Get
                Return ResourceManager.GetString("_533", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _534() As String
            Get
                Return ResourceManager.GetString("_534", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _535() As String
            Get
                Return ResourceManager.GetString("_535", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _536() As String
            Get
                Return ResourceManager.GetString("_536", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _537() As String
            Get
                Return ResourceManager.GetString("_537", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _538() As String
            Get
                Return ResourceManager.GetString("_538", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _539() As String
            Get
                Return ResourceManager.GetString("_539", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _54() As String
            Get
                Return ResourceManager.GetString("_54", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _540() As String
            Get
                Return ResourceManager.GetString("_540", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _541() As String
            Get
                Return ResourceManager.GetString("_541", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _542() As String
            Get
                Return ResourceManager.GetString("_542", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _543() As String
            Get
                Return ResourceManager.GetString("_543", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _544() As String
            Get
                Return ResourceManager.GetString("_544", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _545() As String
            Get
                Return ResourceManager.GetString("_545", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _546() As String
            Get
                Return ResourceManager.GetString("_546", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _547() As String
            Get
                Return ResourceManager.GetString("_547", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _548() As String
            Get
                Return ResourceManager.GetString("_548", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _549() As String
            Get
                Return ResourceManager.GetString("_549", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _55() As String
            Get
                Return ResourceManager.GetString("_55", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _550() As String
            Get
                Return ResourceManager.GetString("_550", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _551() As String
            Get
                Return ResourceManager.GetString("_551", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _552() As String
            Get
                Return ResourceManager.GetString("_552", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _553() As String
            Get
                Return ResourceManager.GetString("_553", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _554() As String
            Get
                Return ResourceManager.GetString("_554", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _555() As String
            Get
                Return ResourceManager.GetString("_555", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _556() As String
            Get
                Return ResourceManager.GetString("_556", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _557() As String
            Get
                Return ResourceManager.GetString("_557", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _558() As String
            Get
                Return ResourceManager.GetString("_558", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _559() As String
            Get
                Return ResourceManager.GetString("_559", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _57() As String
            Get
                Return ResourceManager.GetString("_57", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _570() As String
            Get
                Return ResourceManager.GetString("_570", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _571() As String
            Get
                Return ResourceManager.GetString("_571", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _572() As String
            Get
                Return ResourceManager.GetString("_572", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _573() As String
            Get
                Return ResourceManager.GetString("_573", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _574() As String
            Get
                Return ResourceManager.GetString("_574", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _578() As String
            Get
                Return ResourceManager.GetString("_578", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _58() As String
            Get
                Return ResourceManager.GetString("_58", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _59() As String
            Get
                Return ResourceManager.GetString("_59", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _597() As String
            Get
                Return ResourceManager.GetString("_597", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _62() As String
            Get
                Return ResourceManager.GetString("_62", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _63() As String
            Get
                Return ResourceManager.GetString("_63", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _65() As String
            Get
                Return ResourceManager.GetString("_65", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _73() As String
            Get
                Return ResourceManager.GetString("_73", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _74() As String
            Get
                Return ResourceManager.GetString("_74", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _749() As String
            Get
                Return ResourceManager.GetString("_749", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _75() As String
            Get
                Return ResourceManager.GetString("_75", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _750() As String
            Get
                Return ResourceManager.GetString("_750", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _751() As String
            Get
                Return ResourceManager.GetString("_751", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _752() As String
            Get
                Return ResourceManager.GetString("_752", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _753() As String
            Get
                Return ResourceManager.GetString("_753", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _754() As String
            Get
                Return ResourceManager.GetString("_754", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _755() As String
            Get
                Return ResourceManager.GetString("_755", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _756() As String
            Get
                Return ResourceManager.GetString("_756", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _758() As String
            Get
                Return ResourceManager.GetString("_758", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _759() As String
            Get
                Return ResourceManager.GetString("_759", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _76() As String
            Get
                Return ResourceManager.GetString("_76", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _760() As String
            Get
                Return ResourceManager.GetString("_760", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _761() As String
            Get
                Return ResourceManager.GetString("_761", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _762() As String
            Get
                Return ResourceManager.GetString("_762", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _763() As String
            Get
                Return ResourceManager.GetString("_763", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _764() As String
            Get
                Return ResourceManager.GetString("_764", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _765() As String
            Get
                Return ResourceManager.GetString("_765", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _767() As String
            Get
                Return ResourceManager.GetString("_767", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _771() As String
            Get
                Return ResourceManager.GetString("_771", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _772() As String
            Get
                Return ResourceManager.GetString("_772", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _773() As String
            Get
                Return ResourceManager.GetString("_773", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _775() As String
            Get
                Return ResourceManager.GetString("_775", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _78() As String
            Get
                Return ResourceManager.GetString("_78", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _780() As String
            Get
                Return ResourceManager.GetString("_780", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _783() As String
            Get
                Return ResourceManager.GetString("_783", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _785() As String
            Get
                Return ResourceManager.GetString("_785", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _788() As String
            Get
                Return ResourceManager.GetString("_788", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _79() As String
            Get
                Return ResourceManager.GetString("_79", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _790() As String
            Get
                Return ResourceManager.GetString("_790", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _791() As String
            Get
                Return ResourceManager.GetString("_791", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _792() As String
            Get
                Return ResourceManager.GetString("_792", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _793() As String
            Get
                Return ResourceManager.GetString("_793", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _794() As String
            Get
                Return ResourceManager.GetString("_794", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _798() As String
            Get
                Return ResourceManager.GetString("_798", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _80() As String
            Get
                Return ResourceManager.GetString("_80", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _800() As String
            Get
                Return ResourceManager.GetString("_800", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _805() As String
            Get
                Return ResourceManager.GetString("_805", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _806() As String
            Get
                Return ResourceManager.GetString("_806", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _81() As String
            Get
                Return ResourceManager.GetString("_81", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _814() As String
            Get
                Return ResourceManager.GetString("_814", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _815() As String
            Get
                Return ResourceManager.GetString("_815", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _816() As String
            Get
                Return ResourceManager.GetString("_816", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _82() As String
            Get
                Return ResourceManager.GetString("_82", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _823() As String
            Get
                Return ResourceManager.GetString("_823", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _825() As String
            Get
                Return ResourceManager.GetString("_825", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _826() As String
            Get
                Return ResourceManager.GetString("_826", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _829() As String
            Get
                Return ResourceManager.GetString("_829", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _83() As String
            Get
                Return ResourceManager.GetString("_83", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _830() As String
            Get
                Return ResourceManager.GetString("_830", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _831() As String
            Get
                Return ResourceManager.GetString("_831", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _832() As String
            Get
                Return ResourceManager.GetString("_832", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _833() As String
            Get
                Return ResourceManager.GetString("_833", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _834() As String
            Get
                Return ResourceManager.GetString("_834", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _835() As String
            Get
                Return ResourceManager.GetString("_835", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _836() As String
            Get
                Return ResourceManager.GetString("_836", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _837() As String
            Get
                Return ResourceManager.GetString("_837", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _838() As String
            Get
                Return ResourceManager.GetString("_838", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _839() As String
            Get
                Return ResourceManager.GetString("_839", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _84() As String
            Get
                Return ResourceManager.GetString("_84", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _841() As String
            Get
                Return ResourceManager.GetString("_841", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _842() As String
            Get
                Return ResourceManager.GetString("_842", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _843() As String
            Get
                Return ResourceManager.GetString("_843", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _844() As String
            Get
                Return ResourceManager.GetString("_844", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _845() As String
            Get
                Return ResourceManager.GetString("_845", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _846() As String
            Get
                Return ResourceManager.GetString("_846", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _847() As String
            Get
                Return ResourceManager.GetString("_847", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _848() As String
            Get
                Return ResourceManager.GetString("_848", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _849() As String
            Get
                Return ResourceManager.GetString("_849", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _85() As String
            Get
                Return ResourceManager.GetString("_85", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _850() As String
            Get
                Return ResourceManager.GetString("_850", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _857() As String
            Get
                Return ResourceManager.GetString("_857", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _859() As String
            Get
                Return ResourceManager.GetString("_859", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _86() As String
            Get
                Return ResourceManager.GetString("_86", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _860() As String
            Get
                Return ResourceManager.GetString("_860", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _861() As String
            Get
                Return ResourceManager.GetString("_861", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _862() As String
            Get
                Return ResourceManager.GetString("_862", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _863() As String
            Get
                Return ResourceManager.GetString("_863", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _867() As String
            Get
                Return ResourceManager.GetString("_867", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _868() As String
            Get
                Return ResourceManager.GetString("_868", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _869() As String
            Get
                Return ResourceManager.GetString("_869", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _87() As String
            Get
                Return ResourceManager.GetString("_87", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _870() As String
            Get
                Return ResourceManager.GetString("_870", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _871() As String
            Get
                Return ResourceManager.GetString("_871", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _875() As String
            Get
                Return ResourceManager.GetString("_875", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _876() As String
            Get
                Return ResourceManager.GetString("_876", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _879() As String
            Get
                Return ResourceManager.GetString("_879", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _88() As String
            Get
                Return ResourceManager.GetString("_88", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _880() As String
            Get
                Return ResourceManager.GetString("_880", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _881() As String
            Get
                Return ResourceManager.GetString("_881", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _882() As String
            Get
                Return ResourceManager.GetString("_882", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _884() As String
            Get
                Return ResourceManager.GetString("_884", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _885() As String
            Get
                Return ResourceManager.GetString("_885", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _886() As String
            Get
                Return ResourceManager.GetString("_886", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _887() As String
            Get
                Return ResourceManager.GetString("_887", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _888() As String
            Get
                Return ResourceManager.GetString("_888", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _889() As String
            Get
                Return ResourceManager.GetString("_889", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _89() As String
            Get
                Return ResourceManager.GetString("_89", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _890() As String
            Get
                Return ResourceManager.GetString("_890", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _891() As String
            Get
                Return ResourceManager.GetString("_891", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _893() As String
            Get
                Return ResourceManager.GetString("_893", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _908() As String
            Get
                Return ResourceManager.GetString("_908", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _909() As String
            Get
                Return ResourceManager.GetString("_909", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _910() As String
            Get
                Return ResourceManager.GetString("_910", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _912() As String
            Get
                Return ResourceManager.GetString("_912", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _914() As String
            Get
                Return ResourceManager.GetString("_914", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _915() As String
            Get
                Return ResourceManager.GetString("_915", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _92() As String
            Get
                Return ResourceManager.GetString("_92", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _921() As String
            Get
                Return ResourceManager.GetString("_921", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _922() As String
            Get
                Return ResourceManager.GetString("_922", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _923() As String
            Get
                Return ResourceManager.GetString("_923", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _928() As String
            Get
                Return ResourceManager.GetString("_928", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _929() As String
            Get
                Return ResourceManager.GetString("_929", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _930() As String
            Get
                Return ResourceManager.GetString("_930", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _931() As String
            Get
                Return ResourceManager.GetString("_931", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _94() As String
            Get
                Return ResourceManager.GetString("_94", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _948() As String
            Get
                Return ResourceManager.GetString("_948", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _949() As String
            Get
                Return ResourceManager.GetString("_949", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _95() As String
            Get
                Return ResourceManager.GetString("_95", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _950() As String
            Get
                Return ResourceManager.GetString("_950", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _952() As String
            Get
                Return ResourceManager.GetString("_952", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _953() As String
            Get
                Return ResourceManager.GetString("_953", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _954() As String
            Get
                Return ResourceManager.GetString("_954", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _955() As String
            Get
                Return ResourceManager.GetString("_955", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _956() As String
            Get
                Return ResourceManager.GetString("_956", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _957() As String
            Get
                Return ResourceManager.GetString("_957", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _958() As String
            Get
                Return ResourceManager.GetString("_958", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _959() As String
            Get
                Return ResourceManager.GetString("_959", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _96() As String
            Get
                Return ResourceManager.GetString("_96", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _960() As String
            Get
                Return ResourceManager.GetString("_960", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _961() As String
            Get
                Return ResourceManager.GetString("_961", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _962() As String
            Get
                Return ResourceManager.GetString("_962", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _963() As String
            Get
                Return ResourceManager.GetString("_963", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _964() As String
            Get
                Return ResourceManager.GetString("_964", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _966() As String
            Get
                Return ResourceManager.GetString("_966", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _968() As String
            Get
                Return ResourceManager.GetString("_968", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _969() As String
            Get
                Return ResourceManager.GetString("_969", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _970() As String
            Get
                Return ResourceManager.GetString("_970", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _971() As String
            Get
                Return ResourceManager.GetString("_971", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _972() As String
            Get
                Return ResourceManager.GetString("_972", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _973() As String
            Get
                Return ResourceManager.GetString("_973", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _974() As String
            Get
                Return ResourceManager.GetString("_974", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _975() As String
            Get
                Return ResourceManager.GetString("_975", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _976() As String
            Get
                Return ResourceManager.GetString("_976", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _978() As String
            Get
                Return ResourceManager.GetString("_978", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _980() As String
            Get
                Return ResourceManager.GetString("_980", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _982() As String
            Get
                Return ResourceManager.GetString("_982", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _983() As String
            Get
                Return ResourceManager.GetString("_983", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _984() As String
            Get
                Return ResourceManager.GetString("_984", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _986() As String
            Get
                Return ResourceManager.GetString("_986", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _987() As String
            Get
                Return ResourceManager.GetString("_987", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _988() As String
            Get
                Return ResourceManager.GetString("_988", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _989() As String
            Get
                Return ResourceManager.GetString("_989", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _990() As String
            Get
                Return ResourceManager.GetString("_990", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _991() As String
            Get
                Return ResourceManager.GetString("_991", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _992() As String
            Get
                Return ResourceManager.GetString("_992", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _995() As String
            Get
                Return ResourceManager.GetString("_995", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _996() As String
            Get
                Return ResourceManager.GetString("_996", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property _998() As String
            Get
                Return ResourceManager.GetString("_998", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
