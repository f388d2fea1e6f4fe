namespace EvneNo.ClientSettings.Core
{
    /// <summary>
    /// These aren't attached to types but are used as hints for the UI.
    /// Enums are specified explicitly in the options attribute.
    /// </summary>
    enum DisplayType
    {
        Boolean, //radio
        Number, //textbox
        String, //textbox
        Choices, //Combo
        Multivalued, //defaults to textbox with editbox
        Bitmask, //checkboxes
    }
}
