using System.Configuration;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// An options form: the settings it saves on OK and the pages it shows.
    /// </summary>
    public interface IOptionsForm
    {
        ApplicationSettingsBase AppSettings { get; set; }

        OptionsPanelList Panels { get; }
    }
}
