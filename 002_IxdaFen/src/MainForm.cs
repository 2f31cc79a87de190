/*
 * Hosts every business screen as an MDI child of one maximized window. The menu built in the
 * constructor and the local HTTP service set up in Program both end in Open, which attaches the
 * form to this window and shows it. Menu items build a fresh form on each click, so choosing the
 * same entry twice gives two windows. Task-based entries first show a picker dialog and open
 * nothing when no task is chosen.
 */
using System;
using System.Windows.Forms;
using Bz_Common;

namespace IxdaFen
{
    /// <summary>
    /// 主窗口：各界面以MDI子窗口打开
    /// </summary>
    public class MainForm : Form
    {
        public MainForm()
        {
            Text = "业务系统";
            IsMdiContainer = true;
            Size = new System.Drawing.Size(1200, 800);
            WindowState = FormWindowState.Maximized;
            MenuStrip menu = new MenuStrip();
            ToolStripMenuItem screens = new ToolStripMenuItem("功能");
            Add(screens, "销售方案", () => new frmSalePlanList());
            Add(screens, "采购补差", () => new frmMakeupList());
            Add(screens, "补差收款", () => new frmMakeUpReceiveList());
            Add(screens, "损耗核对", () => new frmLossCheckList());
            Add(screens, "补差规则", () => new frmMakeupruleSet());
            Add(screens, "产品备注", () => new frmProductThing());
            Add(screens, "产品备注(本地)", () => new frmProductThingLocal());
            Add(screens, "客户结算方式", () => new frmSaleInformation());
            // Both entries open the same form type, and LimitModel alone sets which listing it
            // serves.
            Add(screens, "限制销售", () => new frmSalesPCLimit { LimitModel = 1 });
            Add(screens, "独家销售", () => new frmSalesPCLimit { LimitModel = 2 });
            Add(screens, "任务", () => new frmTaskSet3 { TaskID = 0 });
            // PickTask may return null, and Open then shows nothing.
            Add(screens, "任务步骤", () => PickTask(id => new frmTaskSet3 { TaskID = id }));
            Add(screens, "任务进度", () => PickTask(id => new frmTaskProgressDetail { TaskID = id }));
            Add(screens, "任务考核", () => PickTask(id => new frmTaskAssessSet2 { TaskID = id }));
            menu.Items.Add(screens);
            MainMenuStrip = menu;
            Controls.Add(menu);
        }

        private void Add(ToolStripMenuItem parent, string text, Func<Form> create)
        {
            // create runs inside the click handler, so every click builds a new form rather than
            // reusing one.
            parent.DropDownItems.Add(text, null, (s, e) => Open(create()));
        }

        /// <summary>
        /// 以MDI子窗口显示；列表的"新增"(OpenNew)由主窗口打开
        /// </summary>
        public Form Open(Form f)
        {
            // Only these two list screens raise OpenNew; subscribing here lets the form they hand
            // over open as another child of this window, with its caption set.
            if (f is frmMakeupList ml)
                ml.OpenNew += OpenNew;
            else if (f is frmMakeUpReceiveList rl)
                rl.OpenNew += OpenNew;
            // A null form comes from a cancelled task pick; it is returned as null without being
            // shown.
            if (f != null)
            {
                f.MdiParent = this;
                f.Show();
            }
            return f;
        }

        /// <summary>
        /// 界面名(类名)对应的界面类型，未知的名称抛出异常
        /// </summary>
        public static Type ScreenType(string name)
        {
            // The name is looked up case-insensitively, always under the Bz_Common namespace of
            // the assembly holding Module1, so "frmmakeuplist" finds Bz_Common.frmMakeupList.
            // Passing false makes a miss return null instead of throwing, and the check below
            // turns a miss or a non-form type into ArgumentException.
            Type t = typeof(Module1).Assembly.GetType("Bz_Common." + name, false, true);
            if (t == null || !typeof(Form).IsAssignableFrom(t))
                throw new ArgumentException("没有此界面：" + name);
            return t;
        }

        /// <summary>
        /// 打开该类型的界面
        /// </summary>
        public Form OpenScreen(Type t)
        {
            // The type needs a public parameterless constructor; ScreenType does not check this,
            // so a form without one makes Activator throw here.
            return Open((Form)Activator.CreateInstance(t));
        }

        private void OpenNew(Form NewF, string FName)
        {
            // The caption is set before Open, so the child window first appears with it.
            NewF.Text = FName;
            Open(NewF);
        }

        /// <summary>
        /// 选择任务(同 frmTaskSet2：Task_Get 与 popType)，未选则不打开
        /// </summary>
        private Form PickTask(Func<long, Form> create)
        {
            popType pop = new popType();
            pop.dt = BzSQL.GetDataTable(" Task_Get @TaskName=''");
            pop.frmText = "任务选择";
            pop.StartPosition = FormStartPosition.CenterScreen;
            // ShowDialog blocks until the picker closes, and Ret is read only after that.
            pop.ShowDialog();
            // Ret stays null when nothing is chosen; otherwise its TaskID column is converted to
            // long (an int 42 becomes 42L) and handed to create.
            return pop.Ret == null ? null : create(Convert.ToInt64(pop.Ret["TaskID"]));
        }
    }
}
