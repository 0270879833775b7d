using System.CodeDom.Compiler;
using System.ComponentModel;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;

namespace Quarara.Business.Validation.Core.My
{
    /// <summary>Application services.</summary>
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
    {
        /// <summary>
        /// Initializes a new instance of the 
        /// MyApplication class.
        /// </summary>
        public MyApplication()
        {

        }
    }
}
