Imports System.Reflection

''' <summary>The naming and path rules every set folder and cache file rests on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub ReplaceSpecialCharsMapsEachForbiddenCharacter()
        ' Each of / \ < > : * " ? | becomes '-'.
        OnUi(Sub() Assert.Equal("a-b-c-d-e-f-g-h-i-j", StartAsAlice(NewFolder()).ReplaceSpecialChars("a/b\c<d>e:f*g""h?i|j")))
    End Sub

    <Theory>
    <InlineData("Trip", "a.jpg", True)>
    <InlineData("..", "a.jpg", False)>
    <InlineData("Trip", "..\Trip2\a.jpg", False)>
    <InlineData("Trip", "", False)>
    Public Sub SetFolderRuleKeepsFilesInsideTheSetFolder(ByVal title As String, ByVal fileName As String, ByVal inside As Boolean)
        Dim info As New SetInfo With {.PATH = NewFolder(), .PhotoSetTitle = title}
        ' The rule is a private Shared method, so it is found by reflection and invoked with no
        ' target. A title of "..", a name climbing to a sibling folder, and an empty name must all
        ' be rejected.
        Dim rule As MethodInfo = GetType(ProgressBar).GetMethod("IsInsideSetFolder", BindingFlags.NonPublic Or BindingFlags.Static)
        Assert.Equal(inside, rule.Invoke(Nothing, {info, fileName}))
    End Sub

    <Fact>
    Public Sub CachePathRefusesPathsLeavingTheFolder()
        Dim dir As String = NewFolder()
        ' Both tab types must keep the same rule.
        For Each tab As Type In {GetType(PhotoTab), GetType(PhotoSetTab)}
            Dim cachePath As MethodInfo = tab.GetMethod("CachePath", BindingFlags.NonPublic Or BindingFlags.Static)
            Assert.Equal(Path.Combine(dir, "a", "b.jpg"), cachePath.Invoke(Nothing, {dir, "a\b.jpg"}))
            ' Reflection wraps the exception thrown inside the method in a
            ' TargetInvocationException, so the test checks the inner one.
            Dim refused = Assert.Throws(Of TargetInvocationException)(Function() cachePath.Invoke(Nothing, {dir, "..\b.jpg"}))
            Assert.IsType(Of InvalidDataException)(refused.InnerException)
        Next
    End Sub

End Class
