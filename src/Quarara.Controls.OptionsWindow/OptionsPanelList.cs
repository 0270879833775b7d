using System.Collections.Generic;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// The pages of an options form, in the order they were added.
    /// </summary>
    public class OptionsPanelList : List<OptionsPanel>
    {
    }
}
