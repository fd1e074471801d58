/*
 * Registers a diagnostics category with the plug-in host and opens a window when one of its tools
 * is clicked. The constructor loads six bitmaps into one static image list and stores each image's
 * position in a static field. Initialize reads those positions, so an instance must be constructed
 * before Initialize runs. Initialize builds four top-level tools, each with exactly one child, and
 * only the children carry click handlers. Each handler opens a modal dialog or a reused document
 * browser, and logs and shows any exception instead of passing it to the host.
 */
using System;
using System.Text;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Security.Cryptography;

using Brivelin.DalraVel;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.Diagnostics
{
    #region public class Diagnostics : IPlugIn

    public class Diagnostics : IPlugIn   

    {
        #region Internal Variables

        /// <summary>
        /// Positions in mCategoryImageList, -1 until the constructor sets them; they are static, so
        /// every instance reads the values from the latest construction.
        /// </summary>
        static int mCategoryImageIndex = (-1);
        static int mDocTestImageIndex = (-1);
        static int mTestImageIndex = (-1);
        static int mLogfileImageIndex = (-1);
        static int mHardwareImageIndex = (-1);
        static int mCryptoImageIndex = (-1);

        readonly string mName = ResourceHelper.GetString(Strings.Diagnostics);
        readonly string mDescription = ResourceHelper.GetString(Strings.DiagnosticsDescription);
        readonly string mAuthor = ResourceHelper.GetString(Strings.DiagnosticsAuthor);
        /// <summary>
        /// Version of the assembly containing this class, as produced by Version.ToString.
        /// </summary>
        readonly string mVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();

        /// <summary>
        /// Created on the first Tool2_Click and then kept, so later clicks show this same browser
        /// instead of building a new one.
        /// </summary>
        DocBrowser mDocBrowser = null;

        // mCategoryImageList contains the Bitmaps/Images to be used by this PlugIn -only.
        // Do not add any image(s) to the CyCore image list directly, instead 
        // add any/all Bitmaps or images needed by this PlugIn to mCategoryImageList.
        static readonly ImageList mCategoryImageList = new ImageList();

        #endregion internal variables

        #region Constructor

        public Diagnostics()
        {
            // Magenta pixels in each bitmap become transparent; every Images.Add call below passes
            // this same color.
            mCategoryImageList.TransparentColor = System.Drawing.Color.Magenta;

            // Clearing first makes the indices start at 0 on every construction, so the adds
            // return 0 to 5 in order: category 0, doc test 1, test 2, logfile 3, hardware 4,
            // crypto 5. Without the clear, a second instance would append and get 6 to 11.
            mCategoryImageList.Images.Clear();
            mCategoryImageIndex = mCategoryImageList.Images.Add(
                ResourceHelper.LoadBitmap(Strings.B_Diagnostics), mCategoryImageList.TransparentColor);
            // Loads the same resource as the category image, so the doc test tools share the
            // category's picture.
            mDocTestImageIndex = mCategoryImageList.Images.Add(
                ResourceHelper.LoadBitmap(Strings.B_Diagnostics), mCategoryImageList.TransparentColor);
            mTestImageIndex = mCategoryImageList.Images.Add(
                ResourceHelper.LoadBitmap(Strings.B_Diagnostics_Test), mCategoryImageList.TransparentColor);
            mLogfileImageIndex = mCategoryImageList.Images.Add(
                ResourceHelper.LoadBitmap(Strings.B_Diagnostics_Logfile), mCategoryImageList.TransparentColor);
            mHardwareImageIndex = mCategoryImageList.Images.Add(
                ResourceHelper.LoadBitmap(Strings.B_Diagnostics_Hardware), mCategoryImageList.TransparentColor);

            // This bitmap is loaded with the Bitmap(Type, string) constructor, which finds the
            // resource in this type's assembly under this type's namespace. That constructor
            // throws ArgumentException if the resource is missing.
            Bitmap bm = new Bitmap(typeof(Diagnostics), Strings.B_Diagnostics_Crypto);
            mCryptoImageIndex = mCategoryImageList.Images.Add(bm, mCategoryImageList.TransparentColor);
        }

        #endregion public methods

        #region Interface Members

        public void Initialize(IPlugInHost plugInHost)
        {
            // Builds the category and its whole tool tree, then hands it to the host in one call
            // at the end.
            CategoryToolsData categoryTools = new CategoryToolsData(ResourceHelper.GetGuid(Strings.G1));

            categoryTools.CategoryPlugIn = this;
            // The host receives this whole list, so every ToolImageIndex below is a position in
            // mCategoryImageList.
            categoryTools.CategoryAndToolsImageList = mCategoryImageList;
            categoryTools.CategoryImageIndex = mCategoryImageIndex;
            categoryTools.CategoryName = ResourceHelper.GetString(Strings.CategoryName);     // this is the string used on the menu/toolbar button text
            categoryTools.CategoryToolTipText = categoryTools.CategoryName;
            categoryTools.DocumentRelated = false;
            categoryTools.CategoryTools = new ToolsDataList();

            // Each top-level tool gets an empty SubOrHowTools list and no click handler; the one
            // child added to it next is the tool that carries the handler.
            ToolsData tool = new ToolsData(ResourceHelper.GetGuid(Strings.G2));
            tool.ToolName = ResourceHelper.GetString(Strings.ToolName);
            tool.ToolType = ToolsData.TypeOfTool.PushButton;
            tool.ToolImageIndex = mDocTestImageIndex;
            tool.ToolTipText = tool.ToolName;
            tool.SubOrHowTools = new ToolsDataList();
            int docBrowserIndex = categoryTools.CategoryTools.Add(tool);

            // Uses its parent's name, tooltip and image; clicking it opens the document browser.
            ToolsData tool2 = new ToolsData(ResourceHelper.GetGuid(Strings.G3));
            tool2.ToolType = ToolsData.TypeOfTool.PushButton;
            tool2.ToolName = ResourceHelper.GetString(Strings.ToolName);
            tool2.ToolTipText = tool2.ToolName;
            tool2.ToolImageIndex = mDocTestImageIndex;            
            tool2.ToolClickHandler += new ToolClickEventHandler (Tool2_Click);
            int docBrowser2Index = tool.SubOrHowTools.Add(tool2);

            ToolsData tool3 = new ToolsData(ResourceHelper.GetGuid(Strings.G4));
            tool3.ToolName = ResourceHelper.GetString(Strings.ToolName3);
            tool3.ToolType = ToolsData.TypeOfTool.PushButton;
            tool3.ToolImageIndex = mTestImageIndex;
            tool3.ToolTipText = tool3.ToolName;
            tool3.SubOrHowTools = new ToolsDataList();
            int tool3Index = categoryTools.CategoryTools.Add(tool3);

            // Child of tool3 with the same name and image; it opens the logfile dialog.
            ToolsData tool4 = new ToolsData(ResourceHelper.GetGuid(Strings.G5));
            tool4.ToolName = ResourceHelper.GetString(Strings.ToolName3);
            tool4.ToolType = ToolsData.TypeOfTool.PushButton;
            tool4.ToolImageIndex = mTestImageIndex;
            tool4.ToolTipText = tool4.ToolName;
            tool4.ToolClickHandler += new ToolClickEventHandler (Tool4_Click);
            int tool4Index = tool3.SubOrHowTools.Add(tool4);

            ToolsData tool5 = new ToolsData(ResourceHelper.GetGuid(Strings.G6));
            tool5.ToolName = ResourceHelper.GetString(Strings.ToolName5);
            tool5.ToolType = ToolsData.TypeOfTool.PushButton;
            tool5.ToolImageIndex = mLogfileImageIndex;
            tool5.ToolTipText = tool5.ToolName;
            tool5.SubOrHowTools = new ToolsDataList();
            int tool5Index = categoryTools.CategoryTools.Add(tool5);

            // Child of tool5 with the same name and logfile image; it opens the hardware dialog.
            ToolsData tool6 = new ToolsData(ResourceHelper.GetGuid(Strings.G7));
            tool6.ToolName = ResourceHelper.GetString(Strings.ToolName5);
            tool6.ToolType = ToolsData.TypeOfTool.PushButton;
            tool6.ToolImageIndex = mLogfileImageIndex;
            tool6.ToolTipText = tool6.ToolName;
            tool6.ToolClickHandler += new ToolClickEventHandler (Tool6_Click);
            int tool6Index = tool5.SubOrHowTools.Add(tool6);

            // Crypto
#           region Crypto

            ToolsData crypto = new ToolsData(new Guid(Strings.G8));
            crypto.ToolName = ResourceHelper.GetString(Strings.ToolName7);
            crypto.ToolType = ToolsData.TypeOfTool.PushButton;
            // Uses the bitmap loaded through the Bitmap(Type, string) constructor.
            crypto.ToolImageIndex = mCryptoImageIndex;
            crypto.ToolTipText = crypto.ToolName;
            crypto.SubOrHowTools = new ToolsDataList();
            int cryptoIndex = categoryTools.CategoryTools.Add(crypto);

            // Both crypto Guids, Strings.G8 above and G9 here, are parsed by the Guid constructor
            // rather than ResourceHelper.GetGuid. Each must therefore be valid GUID text, or
            // Initialize throws FormatException before CategoryAddTools is reached.
            ToolsData cryptoSub = new ToolsData(new Guid (Strings.G9));
            cryptoSub.ToolName = ResourceHelper.GetString(Strings.ToolName7);
            cryptoSub.ToolType = ToolsData.TypeOfTool.PushButton;
            cryptoSub.ToolImageIndex = mCryptoImageIndex;
            cryptoSub.ToolTipText = cryptoSub.ToolName;
            cryptoSub.ToolClickHandler += new ToolClickEventHandler (CryptoSub_Click);
            int cryptoSubIndex = crypto.SubOrHowTools.Add(cryptoSub);

#           endregion Crypto

            // Registration happens only here, so an exception thrown anywhere above leaves the
            // category unregistered.
            plugInHost.CategoryAddTools(categoryTools);
        }

        #endregion interface members

        #region IDisposable Members
        /// <summary>
        /// The body is empty, so disposing leaves the static image list and the cached mDocBrowser
        /// as they are.
        /// </summary>
        public void Dispose()
        {
            
        }
        #endregion

        #region Public Properties

        public string Description
        {
            get { return mDescription; }
        }
        public string Author
        {
            get { return mAuthor; }
        }
        public string Name
        {
            get { return mName; }
        }
        public string Version
        {
            get { return mVersion; }
        }

        #endregion AssemblyInfo plugin properties


        #region Tool Handlers

        /// <summary>
        /// Creates the browser on the first click, then adds that same instance as a custom view on
        /// this click and every later one.
        /// </summary>
        void Tool2_Click(IView SubOrHowsParentView, Guid SubOrHowToolGuid)
        {
            try
            {
                if (mDocBrowser == null)
                {
                    // The as cast gives null when MDIParent is not a Form, and DocBrowser then
                    // receives that null.
                    mDocBrowser = new DocBrowser(CyCore.Application.MDIParent as Form);
                }

                CyCore.Application.MDIParent.AddCustomView(mDocBrowser);
            }
            catch (Exception e)
            {
                // The failure is logged under this handler's key and shown to the user, so the
                // exception does not go on to the host.
                Logging.Log(this, Strings.Tool2_Click, e.Message, LoggingType.Error);
                MessageBox.Show(e.Message);
            }
        }

        /// <summary>
        /// Shows LogfileDialog modally over the MDI window. The using block disposes it when
        /// ShowDialog returns, and nothing acts on the result.
        /// </summary>
        void Tool4_Click(IView SubOrHowsParentView, Guid SubOrHowToolGuid)
        {
            try
            {
                using (LogfileDialog dialog = new LogfileDialog())
                {
                    DialogResult DialogResult = dialog.ShowDialog(CyCore.Application.MDIWindow);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Strings.Tool4_Click, e.Message, LoggingType.Error);
                DialogResult usrDialogResult = MessageBox.Show(e.Message);
            }
        }

        /// <summary>
        /// Same pattern as Tool4_Click, but with HardwareDialog.
        /// </summary>
        void Tool6_Click(IView SubOrHowsParentView, Guid SubOrHowToolGuid)
        {
            try
            {
                using (HardwareDialog dialog = new HardwareDialog())
                {
                    DialogResult DialogResult = dialog.ShowDialog(CyCore.Application.MDIWindow);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Strings.Tool6_Click, e.Message, LoggingType.Error);
                DialogResult usrDialogResult = MessageBox.Show(e.Message);
            }
        }

        /// <summary>
        /// Same modal pattern with TestDialog; failures are logged under Strings.Tool9_Click.
        /// </summary>
        void Tool9_Click(IView SubOrHowsParentView, Guid SubOrHowToolGuid)
        {
            try
            {
                using (TestDialog dialog = new TestDialog())
                {
                    DialogResult DialogResult = dialog.ShowDialog(CyCore.Application.MDIWindow);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Strings.Tool9_Click, e.Message, LoggingType.Error);
                DialogResult usrDialogResult = MessageBox.Show(e.Message);
            }
        }

        /// <summary>
        /// Shows ToolShowTest modally for the crypto child tool and disposes it afterwards;
        /// failures are logged under Strings.CryptoSub_Click and shown to the user.
        /// </summary>
        void CryptoSub_Click(IView SubOrHowsParentView, Guid SubOrHowToolGuid)
        {
            try
            {
                using (ToolShowTest sub = new ToolShowTest())
                {
                    DialogResult result = sub.ShowDialog(CyCore.Application.MDIWindow);
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, Strings.CryptoSub_Click, e.Message, LoggingType.Error);
                MessageBox.Show(e.Message);
            }
        }

        #endregion tool methods
    }

    #endregion public class Diagnostics : IPlugIn
}
