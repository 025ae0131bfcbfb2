' The game data file's record classes: one line in each record's format, read back through the names the callers use.
Public Class RecordTests
    ''' <summary>
    ''' Each case gives a class name, one comma-separated line, and the name=value pairs expected
    ''' after loading; the pairs are split on spaces and on "=", so no expected value may contain
    ''' either.
    ''' </summary>
    <Theory>
    <InlineData("Assignment", "7,森の奥,4,2", "gkp=7 gkq=森の奥 gkr=4 gks=2")>
    <InlineData("CostRecord", "11,3,2,450", "Id=11 PlanId=3 PartIndex=2 Amount=450")>
    <InlineData("CropInfo", "12,薬草,1,30,8,2,5,10,3,60,4,6,0,11,101", "gjn=12 gjo=薬草 gjp=True gjq=30 gjr=8 gjs=2 gjt=5 gju=10 gjv=3 gjw=60 gjx=4 gjy=6 gjz=False gka=11 gkb=101")>
    <InlineData("DishData", "144,パン,5,12,3,7,8,1,2,6,4,21,22,23,24,25", "giq=144 gir=パン gis=5 git=12 giu=3 gix=1 giy=2 giz=6 gja=4 gjb=21 gjc=22 gjd=23 gje=24 gjf=25 Coin=5 Price=12 Ability=3 Season1=1")>
    <InlineData("Equipment", "3,6,2,12", "Id=3 gkm=6 gkn=2 gko=12")>
    <InlineData("FacilityInfo", "2,裏庭,3000,500", "gjj=2 gjk=裏庭 gjl=3000 gjm=500")>
    <InlineData("Material", "5,9,14", "Id=5 gji=14")>
    <InlineData("ProposalRecord", "8,水路整備,14,1,30,2,6,7", "glz=8 gma=水路整備 gmb=14 gmc=True gmd=30 gme=2 gmf=6 Value5=7")>
    <InlineData("RankRecord", "4,料理人", "HireId=4 Name=料理人")>
    <InlineData("RecipeIngredient", "9,31,12,3", "Id=9 gki=31 gkj=12 gkk=3")>
    <InlineData("Requirement", "6,144,2,5,3", "Id=6 gkd=144 Value2=2 gkf=5 gkg=3")>
    <InlineData("SkillRecord", "10,2,1,5", "Id=10 CityId=2 Slot=1 Ingredient=5")>
    <InlineData("SoundRecord", "13,4,7,2,50,9", "RowId=13 Topic=4 TargetId=7 Kind=2 FirstParameter=50 SecondParameter=9")>
    <InlineData("SpellRecord", "1,2,3,4", "Id=1 Value1=2 Value2=3 Value3=4")>
    <InlineData("Upgrade", "15,3,2,4", "Id=15 gku=3 gkv=2 gkw=4")>
    Public Sub ALineLoadsWhereTheCallersReadIt(ByVal className As String, ByVal line As String, ByVal expected As String)
        ' Looks the class up in MainForm's assembly under the App namespace; the True argument
        ' makes a misspelt class name throw here rather than give Nothing.
        Dim record As Object = Activator.CreateInstance(GetType(MainForm).Assembly.GetType("App." & className, True))
        ' Load is called late-bound because record is typed Object; each class named in the cases
        ' must expose a Load that takes the line.
        record.Load(line)
        For Each pair In expected.Split(" "c)
            Dim nameAndValue = pair.Split("="c)
            ' CallByName reads the named property and CStr formats it, so flags compare as text:
            ' in the CropInfo case, fields 1 and 0 read back as gjp=True and gjz=False.
            Assert.Equal(pair, nameAndValue(0) & "=" & CStr(CallByName(record, nameAndValue(0), CallType.Get)))
        Next
    End Sub
End Class
