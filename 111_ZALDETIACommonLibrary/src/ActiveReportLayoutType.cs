// ActiveReportLayoutType: the layout format of a stored report (LayoutType column): older two-format reports are the default.
namespace ZALDETIA.CommonLibrary
{
    public enum ActiveReportLayoutType
    {
        ActiveReportsTwo = 0,
        ActiveReportsNine = 1,
        HTML = 2,
        UI = 3,
        WebBrowser = 4,
        Version2 = ActiveReportsTwo,
        Version9 = ActiveReportsNine,
        RPX = ActiveReportsTwo,
        Rpx = ActiveReportsTwo,
    }
}
