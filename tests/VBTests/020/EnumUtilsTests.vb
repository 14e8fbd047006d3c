Imports RENVATEC.Utilities
Imports Xunit

Public Class EnumUtilsTests

    ''' <summary>
    ''' Each member covers a different attribute case: EatIn has a class name and both descriptions,
    ''' TakeOut has a class name and an order index, and Drive has none, so each fallback can be
    ''' seen.
    ''' </summary>
    Public Enum Destination
        <EnumClassName("Eat In"), EnumDescription("Dine in", "Table service")> EatIn = 1
        <EnumClassName("Take Out"), EnumOrderIndex(4)> TakeOut = 2
        Drive = 3
    End Enum

    <Fact>
    Public Sub ClassName_IsTheAttributeTextAndReadsBackToTheMember()
        Assert.Equal("Take Out", EnumUtils(Of Destination).GetClassName(Destination.TakeOut))
        ' Without EnumClassName, the member's own name is returned.
        Assert.Equal("Drive", EnumUtils(Of Destination).GetClassName(Destination.Drive))
        Assert.Equal(Destination.TakeOut, EnumUtils(Of Destination).GetEnumFromClassName("Take Out", False))
        ' The Boolean selects case-insensitive matching: True finds EatIn from "EAT IN", while
        ' False throws ArgumentException for the same text.
        Assert.Equal(Destination.EatIn, EnumUtils(Of Destination).GetEnumFromClassName("EAT IN", True))
        Assert.Throws(Of ArgumentException)(Function() EnumUtils(Of Destination).GetEnumFromClassName("EAT IN", False))
    End Sub

    <Fact>
    Public Sub Descriptions_AndIndexes_ComeFromTheirAttributes()
        Assert.Equal("Dine in", EnumUtils(Of Destination).GetDescription(Destination.EatIn))
        Assert.Equal("Table service", EnumUtils(Of Destination).GetExtendedDescription(Destination.EatIn))
        ' A member without EnumDescription falls back to its name as its description.
        Assert.Equal("Drive", EnumUtils(Of Destination).GetDescription(Destination.Drive))
        Assert.Equal(4, EnumUtils(Of Destination).GetOrderIndex(Destination.TakeOut))
        ' GetEnumFromString accepts the underlying number as well as a name; "takeout" matches the
        ' member name TakeOut, not its class name "Take Out", and only because the flag ignores
        ' case.
        Assert.Equal(Destination.Drive, EnumUtils(Of Destination).GetEnumFromString("3", True))
        Assert.Equal(Destination.TakeOut, EnumUtils(Of Destination).GetEnumFromString("takeout", True))
    End Sub

    <Fact>
    Public Sub EnumWrappers_CarryEachMembersDescription()
        Dim wrappers = EnumWrapper(Of Destination).CreateWrappers()
        ' Wrappers come out in declaration order, and TakeOut shows its bare member name because
        ' it has no EnumDescription, even though it has a class name.
        Assert.Equal({"Dine in", "TakeOut", "Drive"}, wrappers.Select(Function(w) w.Description))
        Assert.Equal(4, wrappers(1).OrderIndex)
    End Sub

End Class
