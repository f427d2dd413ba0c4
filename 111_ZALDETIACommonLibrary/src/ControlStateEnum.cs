// How the configuration shows a field on a screen; the screens name each state several ways.
namespace ZALDETIA.CommonLibrary
{
    public enum ControlStateEnum
    {
        Nothing = 0,
        Hidden = 1,
        Visible = 2,
        Readonly = 3,
        ShownByAdmin = 4,
        FieldHidden = Hidden,
        ControlDoesNotShow = Hidden,
        DisabledHidden = Hidden,
        Shown = Visible,
        Editable = Visible,
        EnabledShown = Visible,
        Visible_Editable = Visible,
        ControlIsVisibleAndEditable = Visible,
        ShownReadOnly = Readonly,
        Visible_Readonly = Readonly,
        ControlIsVisibleNotEditable = Readonly,
        DisabledShown = Readonly,
        Disabled = Readonly
    }
}
