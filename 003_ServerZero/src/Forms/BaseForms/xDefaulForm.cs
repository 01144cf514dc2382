using System.ComponentModel;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;

namespace ServerZero.Forms.BaseForms
{
    /// <summary>
    /// Ribbon base of the ServerZero windows: the ribbon on top (each form adds its pages to
    /// ribbonControl1), a status bar with the form's name, and the flag that blocks a second
    /// click while a handler of the form is still running.
    /// </summary>
    public class xDefaulForm : RibbonForm
    {
        protected RibbonControl ribbonControl1;
        protected RibbonStatusBar ribbonStatusBar1;
        protected BarStaticItem FormNamebarStaticItem;
        protected bool bEnableEvents = true;

        public xDefaulForm()
        {
            ribbonControl1 = new RibbonControl();
            ribbonStatusBar1 = new RibbonStatusBar();
            FormNamebarStaticItem = new BarStaticItem();
            ((ISupportInitialize)ribbonControl1).BeginInit();
            ribbonControl1.Name = "ribbonControl1";
            ribbonControl1.Items.Add(FormNamebarStaticItem);
            ribbonStatusBar1.Name = "ribbonStatusBar1";
            ribbonStatusBar1.Ribbon = ribbonControl1;
            ribbonStatusBar1.ItemLinks.Add(FormNamebarStaticItem);
            FormNamebarStaticItem.Name = "FormNamebarStaticItem";
            Controls.Add(ribbonStatusBar1);
            Controls.Add(ribbonControl1);
            Ribbon = ribbonControl1;
            StatusBar = ribbonStatusBar1;
            ((ISupportInitialize)ribbonControl1).EndInit();
        }
    }
}
