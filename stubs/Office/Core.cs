// Stand-in for Microsoft.Office.Core (office.dll), VSTO's ribbon types and the COM add-in
// interfaces (AddInDesignerObjects): the members the add-ins call, and the few the host uses to
// play its part (showing a ribbon's buttons and clicking them).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace Microsoft.Office.Core
{
    public enum MsoTriState { msoFalse = 0, msoTrue = -1 }
    public enum MsoDocProperties { msoPropertyTypeNumber = 1, msoPropertyTypeBoolean = 2, msoPropertyTypeDate = 3, msoPropertyTypeString = 4, msoPropertyTypeFloat = 5 }
    public enum RibbonControlSize { RibbonControlSizeRegular = 0, RibbonControlSizeLarge = 1 }

    public class DocumentProperty
    {
        readonly List<DocumentProperty> owner;
        internal DocumentProperty(List<DocumentProperty> owner) { this.owner = owner; }
        public string Name { get; internal set; }
        public object Value { get; set; }
        public void Delete() => owner.Remove(this);
    }

    public class DocumentProperties : IEnumerable
    {
        readonly List<DocumentProperty> list = new List<DocumentProperty>();

        public DocumentProperty this[object Index] =>
            (Index is string name ? list.FirstOrDefault(p => p.Name == name) : list.ElementAtOrDefault(Convert.ToInt32(Index) - 1))
            ?? throw new ArgumentException("No document property " + Index);

        /// <summary>
        /// LinkToContent, Type and LinkSource are ignored here and the value is stored as given,
        /// whereas Office uses Type to set the property's kind and LinkToContent to link it to
        /// content.
        /// </summary>
        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            if (list.Any(q => q.Name == Name)) throw new ArgumentException("A document property named " + Name + " exists");
            var p = new DocumentProperty(list) { Name = Name, Value = Value };
            list.Add(p);
            return p;
        }

        public IEnumerator GetEnumerator() => list.ToList().GetEnumerator();
    }

    public interface IRibbonControl
    {
        string Id { get; }
    }

    public interface IRibbonUI
    {
        /// <summary>
        /// Only InvalidateControl is declared here; Office's IRibbonUI also has Invalidate,
        /// ActivateTab and other members.
        /// </summary>
        void InvalidateControl(string ControlID);
    }

    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }
}

namespace AddInDesignerObjects
{
    public enum ext_ConnectMode { ext_cm_AfterStartup = 0, ext_cm_Startup = 1, ext_cm_External = 2, ext_cm_CommandLine = 3 }
    public enum ext_DisconnectMode { ext_dm_HostShutdown = 0, ext_dm_UserClosed = 1 }

    public interface IDTExtensibility2
    {
        void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom);
        void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom);
        void OnAddInsUpdate(ref Array custom);
        void OnStartupComplete(ref Array custom);
        void OnBeginShutdown(ref Array custom);
    }
}

namespace Microsoft.Office.Tools.Excel
{
    public class ApplicationFactory
    {
        readonly Ribbon.RibbonFactory ribbonFactory = new Ribbon.RibbonFactory();
        public Ribbon.RibbonFactory GetRibbonFactory() => ribbonFactory;
    }
}

namespace Microsoft.Office.Tools.Ribbon
{
    using Microsoft.Office.Core;

    public delegate void RibbonControlEventHandler(object sender, RibbonControlEventArgs e);

    public class RibbonControlEventArgs : EventArgs
    {
    }

    public class RibbonFactory
    {
        internal readonly List<RibbonBase> Ribbons = new List<RibbonBase>();
        public RibbonTab CreateRibbonTab() => new RibbonTab();
        public RibbonGroup CreateRibbonGroup() => new RibbonGroup();
        public RibbonButton CreateRibbonButton() => new RibbonButton();
    }

    public abstract class RibbonComponent : Component
    {
        public string Name { get; set; }
        public string Label { get; set; }
        /// <summary>
        /// These three do nothing in this stub, whereas VSTO uses them to suspend, resume and run
        /// the ribbon's layout.
        /// </summary>
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
    }

    public class RibbonBase : RibbonComponent
    {
        public RibbonBase(RibbonFactory factory)
        {
            Factory = factory;
            factory.Ribbons.Add(this);
        }

        public RibbonFactory Factory { get; }
        public string RibbonType { get; set; }
        public IList<RibbonTab> Tabs { get; } = new List<RibbonTab>();
    }

    public class RibbonTab : RibbonComponent
    {
        public IList<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
    }

    public class RibbonGroup : RibbonComponent
    {
        public IList<RibbonControl> Items { get; } = new List<RibbonControl>();
    }

    public abstract class RibbonControl : RibbonComponent { }

    public class RibbonButton : RibbonControl
    {
        public RibbonControlSize ControlSize { get; set; }
        public Image Image { get; set; }
        public bool ShowImage { get; set; }
        public event RibbonControlEventHandler Click;

        /// <summary>What the host does when the user clicks the button.</summary>
        public void PerformClick() => Click?.Invoke(this, new RibbonControlEventArgs());
    }

    public abstract class RibbonCollectionBase
    {
        readonly RibbonFactory factory;
        protected RibbonCollectionBase(RibbonFactory factory) { this.factory = factory; }

        /// <summary>The add-in's ribbon of type T, created the first time it is asked for.</summary>
        protected T GetRibbon<T>() where T : RibbonBase, new()
            => factory.Ribbons.OfType<T>().FirstOrDefault() ?? new T();
    }
}
