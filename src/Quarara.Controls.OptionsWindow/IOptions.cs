using Quarara.Controls.OptionsWindow;
using System.Windows.Forms;

namespace Quarara.Controls.OptionsWindow
{
    /// <summary>
    /// An interface provided for the <see cref="OptionsWindow"/> to retrieve the Options panels for a given control.
    /// <para>This interface should be implemented by any control supporting the <see cref="OptionsWindow"/> implementation.</para>
    /// </summary>
    public interface IOptions
    {
        /// <summary>
        /// Retrieves the Options Panels <see cref="IOptions"/> implementing control wishes to have on it's <see cref="OptionsWindow"/> instance.
        /// </summary>
        OptionsPanelList OptionPanels { get; }
    }
}
