using System.CodeDom.Compiler;
using System.ComponentModel.Design;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Quarara.Business.Validation.Core.My
{
    [StandardModule()]
    [HideModuleName()]
    [DebuggerNonUserCode()]
    internal sealed class MySettingsProperty
    {
        [HelpKeyword("My.Settings")]
        internal static global::Quarara.Business.Validation.Core.My.MySettings Settings
        {
            get
            {
                return global::Quarara.Business.Validation.Core.My.MySettings.Default;
            }
        }
    }
}
