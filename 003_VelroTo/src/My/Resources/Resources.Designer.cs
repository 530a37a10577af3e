using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Reflection;
using System.Drawing;

namespace VelroTo.My.Resources
{
    /// <summary>
    ///   Класс ресурса со строгой типизацией для поиска локализованных строк и т.д.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [DebuggerNonUserCode()]
    [Microsoft.VisualBasic.CompilerServices.StandardModule()]
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1812:AvoidUninstantiatedInternalClasses")]
    [Microsoft.VisualBasic.HideModuleName()]
    internal sealed class Resources
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        /// <summary>
        ///   Возвращает представляющий кэшированный экземпляр ResourceManager, используемый этим классом.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    ResourceManager temp = new ResourceManager("VelroTo.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        ///   Переопределяет свойство CurrentUICulture текущего потока для всех
        ///   обращений к ресурсу с помощью этого класса ресурса со строгой типизацией.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static Bitmap elka
        {
            get
            {
                object obj = ResourceManager.GetObject("elka", resourceCulture);
                return (Bitmap)(obj);
            }
        }

        internal static Bitmap Help_32x32
        {
            get
            {
                object obj = ResourceManager.GetObject("Help_32x32", resourceCulture);
                return (Bitmap)(obj);
            }
        }

        internal static Bitmap tree
        {
            get
            {
                object obj = ResourceManager.GetObject("tree", resourceCulture);
                return (Bitmap)(obj);
            }
        }

        internal static Bitmap Снежинка
        {
            get
            {
                object obj = ResourceManager.GetObject("Снежинка", resourceCulture);
                return (Bitmap)(obj);
            }
        }
    }
}
