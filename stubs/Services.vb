' Stand-ins for the bank's security service, audit store, menus and framework services (not the real
' services): every answer is computed from the tables of BankStore and the request.
Imports System.Collections.Generic
Imports System.Linq
Imports WELNONO.DAL_WELNONO

Namespace SAM
    Public Class ClsSecurity
        ''' <summary>{"-1", ""} when the role may open the screen; else a failure code and a VALIDATIONS ERRMSG.</summary>
        Public Function FuncisMnuValid(ByVal UnqId As String, ByVal UsrId As String, ByVal ScrId As String, ByVal WhenAt As String, ByVal BrId As String, ByVal JobRole As String, ByVal ErrMsg As String) As String()
            If IsNothing(Find("Rights", "JobRole", JobRole, "ScrId", ScrId)) Then
                Return {"1", BankStore.Errmsg("VALIDATIONS", "You have no rights to open this screen")}
            End If
            Return {"-1", ""}
        End Function
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTAuditTrail
    Public Class DAL_AuditTrial
        Public Sub FnCallFrmUIInsertAudit(ByVal UnqId As String, ByVal Kind As String, ByVal UsrId As String, ByVal ScrId As String, ByVal AuditDate As String, ByVal Action As String)
            Data.Tables("Audit").Rows.Add(UnqId, Kind, UsrId, ScrId, AuditDate, Action)
        End Sub
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTDeveloper
    Public Class clsUIFunctions
        Public Function FnGetDelimiter(ByVal Purpose As String) As String
            Return "~"
        End Function

        ''' <summary>
        ''' Reads a Get It text "ACRONYM~MODE~KEYS…"; Nothing when the acronym names no screen the role may open.
        ''' </summary>
        Public Function FnGetItCommon(ByVal Text As String, ByVal ScrId As String, ByVal UsrId As String, ByVal JobRole As String) As Collection
            Dim Parts() As String = Split(Text, FnGetDelimiter("GetIt"))
            Dim Menu As DataRow = Find("Menus", "ScrAcronym", Parts(0))
            If Parts(0) = "" OrElse IsNothing(Menu) OrElse IsNothing(Find("Rights", "JobRole", JobRole, "ScrId", Menu("ScrId"))) Then Return Nothing
            Dim Values As New Collection
            Values.Add(-1, "HasValues")
            Values.Add(Menu("MId"), "MnuId")
            Values.Add(Menu("ScrId"), "ScreenId")
            Values.Add(Menu("MenuPath"), "MenuPath")
            Values.Add(Menu("AccessRights"), "AccessRights")
            Values.Add(Menu("ScrAcronym"), "ScrAcronym")
            Values.Add(Menu("ScrType"), "ScrType")
            Values.Add(If(Parts.Length > 1, Parts(1), ""), "Mode")
            Values.Add(String.Join(FnGetDelimiter("GetIt"), Parts.Skip(2)), "KeyFields")
            Values.Add(Parts.Length, "SplitLength")
            Values.Add(ScreenUrl(Menu), "PageType")
            Return Values
        End Function

        ''' <summary>Ids ("BrID~PrdID~AcctID") of the unauthorised records whose ids start with the keys.</summary>
        Public Function FnGetUnAuthorizedId(ByVal UnqId As String, ByVal ScrId As String, ByVal KeyFields As String) As String()
            Return (From Row As DataRow In Data.Tables("OTS").Rows
                    Where Row("RecStatus") = "Unauthorised"
                    Select Id = Row("BrID") & "~" & Row("PrdID") & "~" & Row("AcctID")
                    Where Id.StartsWith(KeyFields)).ToArray()
        End Function
    End Class
End Namespace

Namespace WELNONO.DAL_WELNONO
    Public Class clsWELNONO
    End Class

    ''' <summary>The menus: rows with MId, ScrId, MenuPath, AccessRights, link, MnuType.</summary>
    Public Class OM_MainPage
        Public Function FnGetUpMenuDetl(ByVal UnqId As String, ByVal MId As String, ByVal UsrId As String, ByVal JobRole As String) As DataSet
            Dim Menu As DataRow = Find("Menus", "MId", MId)
            Return MenuSet(Data.Tables("Menus").Select("MId = '" & If(IsNothing(Menu), "", Menu("ParentMId")).Replace("'", "''") & "'"))
        End Function

        Public Function FnGetTopMenuDetl(ByVal UnqId As String, ByVal MId As String, ByVal UsrId As String, ByVal JobRole As String) As DataSet
            Return MenuSet(Data.Tables("Menus").Select("ParentMId = ''"))
        End Function

        Public Function FnGetChildMnuDetl(ByVal UnqId As String, ByVal ToolTxt As String, ByVal UsrId As String, ByVal MId As String, ByVal JobRole As String) As DataSet
            Return MenuSet(Data.Tables("Menus").Select("ParentMId = '" & MId.Replace("'", "''") & "'"))
        End Function
    End Class
End Namespace

Namespace WELNONO.DAL_THEMEPROCBS
    Public Class clsTHEMEPROCBS
    End Class
End Namespace
