using System;
using System.Collections;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Management;
using System.Net;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.ServiceProcess;
using System.Text;
using System.Threading;
using GdPicture;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using static DVCommon.ModMain;

namespace ValreZa
{
    public class MelranexOCR : ServiceBase
    {

        public MelranexOCR()
        {
            InitializeComponent();
        }

        // UserService overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        // Required by the Component Designer
        private System.ComponentModel.IContainer components;

        // NOTE: The following procedure is required by the Component Designer
        // It can be modified using the Component Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.ServiceName = "MelranexOCRSB";
        }

        public enum OCR
        {
            NotdoOCRScan = 0,
            Scan = 1,
            NotdoOCRImport = 2,
            Import = 3,
            TextBase = 4,
            ReOCR = 5,
            Failure = 6,
            OCRed = 7,
            Unavailable = 8,
            OtherThanPDF = 9,
            Processing = 10
        }




        public string strVersionNote;
        public short intAction;
        public CultureInfo Cl_En = new CultureInfo("en-US", true);
        private string strExt;
        private bool blnFileVersion;
        private string strIdxPath;
        private string[] VarExt = new string[5];
        private string strPhysicalLoc;
        private string strMode;
        private bool blnIndexingIsRunning = false;
        private bool blnIndexFolder;
        private string strServerName = Dns.GetHostName();
        private string connectionString;
        public DBOperation.clsSQLDBOperation objDB;
        private System.Threading.Timer timerIndex;
        public ArrayList arrParam;
        public ArrayList arrValue;
        private string OCR_key;
        private string cpuID;
        private Thread iniThread;
        private bool OCR_Register;
        private short OCR_FileCount;
        private string sqlInstanceName;
        private string dbName;
        private string DVsa;
        private OCR valOCR;
        private PerformanceCounter pc;
        private long fleSize;
        private GdPictureImaging oGdPictureImaging = new GdPictureImaging();
        private GdPicturePDF gdPicPdf = new GdPicturePDF();
        private bool blnExceptionOccur;
        const string dllPath = @"\bin32\timg2pdfa.dll";
        [DllImport("kernel32.dll", EntryPoint = "SetProcessWorkingSetSize", CharSet = System.Runtime.InteropServices.CharSet.Auto, SetLastError = true)]
        private static extern bool SetProcessWorkingSetSize(IntPtr procHandle, int min, int max);

        [DllImport(dllPath, EntryPoint = "convertTiff2OcrdPdfEx", CallingConvention = System.Runtime.InteropServices.CallingConvention.Cdecl)]
        private static extern int convertTiff2OcrdPdfEx([In(), MarshalAs(UnmanagedType.I4)] int argc, [In(), MarshalAs(UnmanagedType.LPArray)] byte[] argv);
        // The main entry point for the process
        [MTAThread()]
        public static void Main()
        {
            ServiceBase[] ServicesToRun;

            // More than one user Service may run within the same process. To add
            // another service to this process, change the following line to
            // create a second service object.
            ServicesToRun = new ServiceBase[] { new MelranexOCR() };

            ServiceBase.Run(ServicesToRun);
        }
        /// <summary>
        /// Set things in motion so your service can do its work.
        /// </summary>
        protected override void OnStart(string[] args)
        {
            try
            {
                strPhysicalLoc = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + "\\Melranex\\OCR";
                OCR_key = Decrypt("ENCRYPTED_OCR_KEY_PLACEHOLDER", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                sqlInstanceName = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("SQLInstanceName"));
                dbName = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("DBName"));
                DVsa = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("DVSBSa"));
                DVsa = Decrypt(DVsa, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                // connect timeout=0 makes connection attempts wait without a time limit. MARS lets
                // several commands share the one connection that objDB keeps.
                connectionString = "Data Source=" + sqlInstanceName + ";Initial Catalog=" + dbName + ";connect timeout=0;MultipleActiveResultSets=True;User ID=DVSBSA;Password=" + DVsa;
                GdPicture.LicenseManager Lmr;
                Lmr = new GdPicture.LicenseManager();
                Lmr.RegisterKEY("GDPICTURE_LICENSE_KEY");
                oGdPictureImaging.SetLicenseNumberUpgrade("GDPICTURE_OLD_LICENSE_KEY", "GDPICTURE_LICENSE_KEY");
                gdPicPdf.SetLicenseNumber("GDPICTURE_LICENSE_KEY");
                oGdPictureImaging.SetLicenseNumberOCRTesseract("GDPICTURE_LICENSE_KEY");
                // The CPU id lookup, the registration check and the database object are built off
                // the service thread, so OnStart returns quickly even while WMI retries are in
                // progress.
                iniThread = new Thread(initilizeThread);
                iniThread.Start();
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
        }
        /// <summary>
        /// Stop this service.
        /// </summary>
        protected override void OnStop()
        {
            try
            {
                // Stops the periodic callbacks before disposing. If initilizeThread never got as
                // far as creating the timer, the empty catch absorbs the failure.
                timerIndex.Change(0, -1);
                timerIndex.Dispose();
            }
            catch (Exception)
            {
            }
            finally
            {
                // Saves the trial counter on shutdown so an unregistered install continues from
                // the same count after a restart.
                if (OCR_Register == false)
                {
                    string OCR_Key = Encrypt(Conversions.ToString(OCR_FileCount), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                    Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).SetValue("Opcnt", OCR_Key);
                }
                try
                {
                    objDB.closeConnection();
                    objDB.Dispose();
                }
                catch (Exception ex)
                {
                    WriteLogOCR(ex.ToString());
                }
            }
        }
        public void initilizeThread()
        {
            try
            {
                cpuID = Conversions.ToString(GetCpuid());
                OCR_Register = IsRegister();
                objDB = new DBOperation.clsSQLDBOperation(connectionString);
                // Due time 0 runs the first pass straight away, and then the timer repeats every
                // 30000 ms.
                timerIndex = new System.Threading.Timer(tmrIndex_TimerCallBack, null, 0, 30000);
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
        }
        private void tmrIndex_TimerCallBack(object state)
        {
            // Skips a tick while an earlier pass is still running, because the timer fires every
            // 30 seconds whether or not the last callback has finished.
            if (blnIndexingIsRunning == false)
            {
                blnIndexingIsRunning = true;

                try
                {
                    // OCRRunMode 1 runs on every tick, 2 only inside the OCRStart–OCREnd window of
                    // the current day, and 3 only when measured CPU load is below OCRCPU. Any
                    // other value does nothing.
                    if (Operators.ConditionalCompareObjectEqual(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRRunMode"), 1, false))
                    {
                        objDB.OpenConnection();
                        if (Conversions.ToBoolean(objDB.blnConOpen))
                        {
                            StartInexing();
                        }
                    }
                    else if (Operators.ConditionalCompareObjectEqual(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRRunMode"), 2, false))
                    {
                        string strStartTime;
                        string strEndTime;
                        strStartTime = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRStart"));
                        strEndTime = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCREnd"));
                        // Both bounds are inclusive and are built on today's date. A window that
                        // crosses midnight, for example 22:00–06:00, never matches.
                        if ((DateTime.Compare(DateAndTime.Now, NewDate(strStartTime)) >= 0) & (DateTime.Compare(DateAndTime.Now, NewDate(strEndTime)) <= 0))
                        {
                            objDB.OpenConnection();
                            if (Conversions.ToBoolean(objDB.blnConOpen))
                            {
                                StartInexing();
                            }
                        }
                    }
                    else if (Operators.ConditionalCompareObjectEqual(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRRunMode"), 3, false))
                    {
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectLess(CPULoad(), Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRCPU"), false)))
                        {
                            objDB.OpenConnection();
                            if (Conversions.ToBoolean(objDB.blnConOpen))
                            {
                                StartInexing();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    WriteLogOCR(ex.ToString());
                }
                finally
                {
                    // Cleared in finally, so an exception cannot leave the guard stuck and stop
                    // every later tick.
                    blnIndexingIsRunning = false;
                }
            }
        }
        public short CPULoad() 
        {
            short result = default(short);
            short r = 0;
            short x = default(short);
            // Takes four samples 1500 ms apart. Only the value computed in the last loop pass is
            // returned, and it is the difference between successive samples divided by the
            // interval.
            int SmpL = 1500;
            try
            {
                pc = new PerformanceCounter("Processor", "% Processor Time", "_Total");

                long a;
                long b = GetCurrentUsageValue();
                Thread.Sleep(SmpL);
                for (; r <= 2; r += 1)
                {
                    a = GetCurrentUsageValue();
                    x = (short)System.Math.Round((double)(a - b) / (double)SmpL);
                    Thread.Sleep(SmpL);
                    b = a;
                }
                result = x;
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
            finally
            {
                // Runs even when construction failed. In that case pc still holds the counter from
                // an earlier call, or is null on the first call.
                pc.Dispose();
            }

            return result;
        }
        public long GetCurrentUsageValue()
        {
            long result = new long();
            try
            {
                 pc.NextValue();
           
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
            return result;
        }
        public DateTime NewDate(string time)
        {
            DateTime result = new DateTime();
            try
            {
                // Expects "HH:mm", taking hours from characters 0–1 and minutes from characters
                // 3–4. For example, "07:30" becomes today at 07:30:00. Any parse failure falls
                // back to the current time.
                result = new DateTime(DateAndTime.Now.Year, DateAndTime.Now.Month, DateAndTime.Now.Day, Conversions.ToInteger(time.Substring(0, 2)), Conversions.ToInteger(time.Substring(3, 2)), 0, DateTimeKind.Local);
            }
            catch (Exception)
            {
                result = DateAndTime.Now;
            }
            return result;
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        internal object GetCpuid()
        {
            object result = null;
            ManagementObjectCollection.ManagementObjectEnumerator managementObjectEnumerator = default(ManagementObjectCollection.ManagementObjectEnumerator);
            short intTryCount = default(short);
            short intMaxRetries = 6;
            string strID;
            try
            {
                intTryCount = 0;
                // Makes up to seven attempts (tries 0 to 6). Reaching this test with the counter
                // at 7 means every attempt failed.
                while (intTryCount <= intMaxRetries)
                {
                    try
                    {
                        strID = string.Empty;
                        ManagementClass mc = new ManagementClass("Win32_Processor");
                        ManagementObjectCollection moc = mc.GetInstances();
                        try
                        {
                            managementObjectEnumerator = moc.GetEnumerator();
                            while (managementObjectEnumerator.MoveNext())
                            {
                                ManagementObject mo = (ManagementObject)managementObjectEnumerator.Current;
                                // Only the first processor that reports an id is used, so a
                                // multi-socket machine always gives the same id.
                                if (string.Compare(strID, string.Empty, false) == 0)
                                {
                                    strID = mo.Properties["ProcessorId"].Value.ToString();
                                }
                            }
                        }
                        finally
                        {
                            if (managementObjectEnumerator != null)
                                managementObjectEnumerator.Dispose();
                        }
                        result = strID;
                        break;
                    }
                    catch (Exception exx)
                    {
                        WriteLogOCR(exx.ToString());
                    }
                    intTryCount = System.Convert.ToInt16(intTryCount + 1);
                }
                if (intTryCount > intMaxRetries)
                {
                    WriteLogOCR("Windows Management Instrumentation service is either not running or is not responding. This operating system service is required by Melranex andit needs to be running properly before startup can proceed. Please start this service and try again. Startup will now be terminated.");
                    // This stops the whole process, not just this method, because without the CPU
                    // id the registration check cannot run.
                    ProjectData.EndApp();
                }
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
                if (show_error)
                {
                    Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                }
            }
            return result;
        }
        public string GetPath(string filefolderid, string stateDelete = "N")
        {
            ArrayList arrS;
            ArrayList arrSize;
            ArrayList arrDic;
            ArrayList arrType;
            ArrayList arrValue;
            ArrayList arrParam;
            string result = "";
            try
            {
                arrDic = new ArrayList();
                arrParam = new ArrayList();
                arrValue = new ArrayList();
                arrS = new ArrayList();
                arrType = new ArrayList();
                arrSize = new ArrayList();
                arrDic.Add("ID");
                // The stored procedure takes a 10-character ID, so only the first 10 characters
                // are sent. A shorter string throws, and the method then returns "False>False".
                arrParam.Add(filefolderid.Substring(0, 10));
                arrValue.Add(1);
                arrType.Add(System.Data.SqlDbType.Char);
                arrSize.Add(10);
                arrDic.Add("STATE");
                arrParam.Add(stateDelete);
                arrValue.Add(1);
                arrType.Add(System.Data.SqlDbType.Char);
                arrSize.Add(1);
                result = Conversions.ToString(objDB.storeProcedureScalar("DBO.[ABSOLUTENAMEPATH]", arrDic, arrParam, arrValue, ref arrS, arrType, arrSize));
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
                result = "False>False";
            }
            finally
            {
                arrDic = null;
                arrParam = null;
            }
            return result;
        }
        public short OCR_File(string path, OCR valOCR, string fleId, bool reOCR = false)
        { //OCR_FLAG 0-Scan no OCR,1- Scan OCR done,2-Import no OCR,3- Import OCR done,4-Already text base,5-ReOCR,6-OCR failed,7-Version created ,8-Module Unavailable, 9-Other than PDF, 10- Processing
            int hImg = default(int);
            int hPageImg = default(int);
            short result = default(short);
            int intDPI;
            int intRotate;
            int i;
            GdPictureStatus status = GdPictureStatus.OK;
            try
            {
                WriteLogOCR("**********************************************************************");
                WriteLogOCR("OCR File Start: " + path);
                blnExceptionOccur = false;
                if (gdPicPdf.LoadFromFile(path, false) == GdPictureStatus.OK)
                {
                    string strPDFToTif;
                    // Cuts the last three characters and adds "tif", so the path must end in a
                    // three-letter extension. For example, "C:\Data\A000000001.pdf" becomes
                    // "C:\Data\A000000001.tif".
                    strPDFToTif = Strings.Mid(path, 1, Strings.Len(path) - 3) + "tif";
                    int loopTo;
                    loopTo = gdPicPdf.GetPageCount();
                    for (i = 1; i <= loopTo; i++)
                    {
                        try
                        {
                            gdPicPdf.SelectPage(i);
                            // A page that already has text ends the file as text-based (4), unless
                            // this is a Scan row or a re-OCR run. Those two always rasterise every
                            // page.
                            if (reOCR == false & !(valOCR == OCR.Scan) && gdPicPdf.PageHasText() == true)
                            {
                                WriteLogOCR(path + " File is text-base");
                                // The multipage TIFF exists only after page 1 has been saved, so
                                // it is closed and released only from page 2 onward.
                                if (i != 1)
                                {
                                    oGdPictureImaging.TiffCloseMultiPageFile(hImg);
                                    oGdPictureImaging.ReleaseGdPictureImage(hImg);
                                }
                                gdPicPdf.CloseDocument();
                                // is to change the 4 since it is file which is text base no need to OCR
                                result = 4;
                                return result;
                            }
                            else
                            {
                                if (reOCR)
                                {
                                    if (gdPicPdf.PageHasShape())
                                    {
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(300, (i != 0));
                                    }
                                    else if (gdPicPdf.PageHasText())
                                    {
                                        intDPI = GetFileDPI(path, System.Convert.ToInt16(i));
                                        // Rendering resolution has a floor of 200 DPI. An embedded
                                        // image at 150 DPI is rendered at 200, and one at 300
                                        // stays at 300.
                                        intDPI = Conversions.ToInteger(Interaction.IIf(intDPI < 200, 200, intDPI));
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(intDPI, (i != 0));
                                    }
                                    else if (blnExceptionOccur == true && gdPicPdf.GetPageImageCount() == 1)
                                    {
                                        hPageImg = gdPicPdf.ExtractPageImage(1);
                                        intRotate = gdPicPdf.GetPageRotation();
                                        if (intRotate != 0)
                                        {
                                            oGdPictureImaging.RotateAngle(hPageImg, intRotate);
                                        }
                                    }
                                    else if (blnExceptionOccur == false && gdPicPdf.GetPageImageCount() == 0)
                                    {
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(300, (i != 0));
                                    }
                                    else
                                    {
                                        intDPI = GetFileDPI(path, System.Convert.ToInt16(i));
                                        intDPI = Conversions.ToInteger(Interaction.IIf(intDPI < 200, 200, intDPI));
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(intDPI, (i != 0));
                                    }
                                }
                                else
                                {
                                    if (gdPicPdf.PageHasShape())
                                    {
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(300, (i != 0));
                                    }
                                    else if (blnExceptionOccur == false && gdPicPdf.GetPageImageCount() == 1)
                                    {
                                        hPageImg = gdPicPdf.ExtractPageImage(1);
                                        intRotate = gdPicPdf.GetPageRotation();
                                        if (intRotate != 0)
                                        {
                                            oGdPictureImaging.RotateAngle(hPageImg, intRotate);
                                        }
                                    }
                                    else if (blnExceptionOccur == false && gdPicPdf.GetPageImageCount() == 0)
                                    {
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(300, (i != 0));
                                    }
                                    else
                                    {
                                        intDPI = GetFileDPI(path, System.Convert.ToInt16(i));
                                        intDPI = Conversions.ToInteger(Interaction.IIf(intDPI < 200, 200, intDPI));
                                        hPageImg = gdPicPdf.RenderPageToGdPictureImage(intDPI, (i != 0));
                                    }
                                }
                                // Page 1 creates the multipage TIFF and hImg keeps that handle
                                // until the end. Each later page is appended to it and its own
                                // handle is released straight away.
                                if (i == 1)
                                {
                                    hImg = hPageImg;
                                    status = oGdPictureImaging.TiffSaveAsMultiPageFile(hImg, strPDFToTif, TiffCompression.TiffCompressionAUTO);

                                }
                                else
                                {

                                    status = oGdPictureImaging.TiffAddToMultiPageFile(hImg, hPageImg);
                                    oGdPictureImaging.ReleaseGdPictureImage(hPageImg);
                                }
                                blnExceptionOccur = false;
                            }
                        }
                        catch (Exception) 
                        {
                            // blnExceptionOccur is set here only by a failure on the page just
                            // tried, and every page that succeeds clears it at the end of the try.
                            // So a second failure in a row on the same page gives up on the whole
                            // file.
                            if (blnExceptionOccur)
                            {
                                if (i != 1)
                                {
                                    oGdPictureImaging.TiffCloseMultiPageFile(hImg);
                                    oGdPictureImaging.ReleaseGdPictureImage(hImg);
                                }
                                gdPicPdf.CloseDocument();
                                System.IO.File.Delete(Strings.Mid(path, 1, Strings.Len(path) - 3) + "tif");
                                result = 6;
                                return result;
                            }
                            else
                            {
                                blnExceptionOccur = true;
                                // Stepping the counter back retries the same page once with
                                // blnExceptionOccur set, which sends it down a different
                                // extraction branch. A second exception on that page ends the file
                                // with result 6.
                                i = i - 1;
                            }
                        }


                    }
                    // Closing the multipage file flushes the TIFF before convertToPDF reads it,
                    // and releasing hImg frees the first page's image.
                    oGdPictureImaging.TiffCloseMultiPageFile(hImg);
                    oGdPictureImaging.ReleaseGdPictureImage(hImg);
                }
                else
                {
                    WriteLogOCR(path + " is not open by GDPicture");
                    gdPicPdf.CloseDocument();
                    result = 6;
                    return result;
                }
                gdPicPdf.CloseDocument();
                WriteLogOCR("PDF to Tif done");
                // strExt is the field that StartInexing sets for the current row, not something
                // derived from path. OCR_File relies on it being set before the call.
                if (strExt.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase))
                {
                    // Now points at the TIFF that was just written, which is the input for the OCR
                    // conversion.
                    path = Strings.Mid(path, 1, Strings.Len(path) - 3) + "tif";
                    // Every file uses this one fixed temp name, so only one conversion can be in
                    // progress at a time. A leftover from an earlier run is removed first.
                    string OCRedFilePath = System.IO.Path.GetTempPath() + "Melranex_Temp.pdf";
                    if (System.IO.File.Exists(OCRedFilePath))
                    {
                        try
                        {
                            System.IO.File.Delete(OCRedFilePath);
                        }
                        catch (Exception exx)
                        {
                            WriteLogOCR(exx.ToString());
                        }
                    }
                    int nResult = convertToPDF(path, OCRedFilePath);
                    if (nResult == -1)
                    {
                        if (System.IO.File.Exists(path))
                        {
                            System.IO.File.Delete(path);
                        }
                        WriteLogOCR("OCR failed");
                        result = 6;
                        return result;
                    }
                    else
                    {
                        // The trial counter grows only after the conversion returns something
                        // other than -1, so files that fail or are text-based do not count.
                        if (OCR_Register == false)
                        {
                            OCR_FileCount = System.Convert.ToInt16(OCR_FileCount + 1);
                        }
                        // Swaps "tif" back for the row's own extension to get the original
                        // file's path again (the name is case-sensitive off Windows).
                        path = Strings.Mid(path, 1, Strings.Len(path) - 3) + strExt.Substring(1);
                        fleSize = new System.IO.FileInfo(OCRedFilePath).Length;
                        // When OCRVerNot is false, Import and ReOCR rows get a new database
                        // version before the document is replaced. Scan rows never do.
                        if (Operators.ConditionalCompareObjectEqual(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("OCRVerNot"), false, false))
                        {
                            if (valOCR == OCR.Import || valOCR == OCR.ReOCR)
                            {
                                Addversion4(fleId);
                            }
                        }
                        // The original is first renamed to "<name>_old.PDF", then the OCR output
                        // is copied over the original name, and only then is the old copy deleted.
                        // If the copy fails, the source still exists under _old.
                        System.IO.File.Move(path, string.Format("{0}_old.PDF", Strings.Mid(path, 1, Strings.Len(path) - 4)));
                        Thread.Sleep(10);
                        System.IO.File.Copy(OCRedFilePath, path, true);
                        Thread.Sleep(10);
                        System.IO.File.Delete(string.Format("{0}_old.PDF", Strings.Mid(path, 1, Strings.Len(path) - 4)));
                        // This removes the intermediate TIFF. path still ends in the PDF extension here, so
                        // the extension is swapped back to "tif" again.
                        System.IO.File.Delete(Strings.Mid(path, 1, Strings.Len(path) - 3) + "tif");
                        WriteLogOCR("Done successfully");
                        result = 7;
                        return result;
                    }
                }

            }
            catch (Exception exx)
            {
                WriteLogOCR(exx.ToString());
                result = 6;
                return result;
            }
            finally
            {
                OptimizeMemory();
            }
            return result;

        }
        public int convertToPDF(string inFile, string outFile)
        {
            int result = 0;
            try
            { 
            // The native entry point takes an argv-style buffer. Each space becomes a NUL
            // separator, and the trailing space becomes the last terminator. That gives the six
            // tokens passed as argc: --lang, tur, --image, the input path, --result and the output
            // path. The paths must contain no spaces, or the token count would no longer be six.
            string cmd = String.Format(@"--lang tur --image {0} --result {1} ", inFile, outFile);
            char[] cmdChars = cmd.ToCharArray();
            int s = 0;
            int i = 0;
            int e = cmdChars.Length - 1;
            for (i = s; i <= e; i++)
            {
                if (string.Compare(System.Convert.ToString(cmdChars[i]), " ", false) == 0)
                    cmdChars[i] = Char.MinValue;
            }
            UTF8Encoding codec = new UTF8Encoding();
            Byte[] cmdBytes = codec.GetBytes(cmdChars);
            int nResult = 0;
            // A return of -1 comes only from the catch below, which covers managed exceptions such
            // as a missing DLL. Any other value is passed back unchanged.
            nResult = convertTiff2OcrdPdfEx(6, cmdBytes);
            result = nResult;
        }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
                result = -1;
            }
            return result;
            


        }
        public int GetFileDPI(ref GdPicturePDF InputPDF)
    {
        float intDPI = 0;
        int dpi = default(int);
        float fHorzRes;
        float fVertRes;
        int i;
        int nPageCount;
        int hImg;
        try
        {
            nPageCount = InputPDF.GetPageImageCount();
            int loopTo;
            loopTo = nPageCount;
            for (i = 1; i <= loopTo; i++)
            {
                hImg = InputPDF.ExtractPageImage(i);

                if (hImg != 0)
                {
                    fHorzRes = oGdPictureImaging.GetHorizontalResolution(hImg);
                    fVertRes = oGdPictureImaging.GetVerticalResolution(hImg);
                    if (fHorzRes >= fVertRes & fHorzRes > intDPI)
                    {
                        intDPI = fHorzRes;
                    }
                    else if (fVertRes > intDPI)
                    {
                        intDPI = fVertRes;
                    }
                    oGdPictureImaging.ReleaseGdPictureImage(hImg);
                }
            }
            dpi = (int)System.Math.Round((double)intDPI);
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
        return dpi;
    }
    public int GetFileDPI(string path, short page)
    {
        float intDPI = 0;
        int dpi = default(int);
        float fHorzRes;
        float fVertRes;
        int i;
        int nPageCount;
        int hImg;
        try
        {
            nPageCount = gdPicPdf.GetPageImageCount();
            int loopTo;
            loopTo = nPageCount;
            for (i = 1; i <= loopTo; i++)
            {
                hImg = gdPicPdf.ExtractPageImage(i);

                if (hImg != 0)
                {
                    fHorzRes = oGdPictureImaging.GetHorizontalResolution(hImg);
                    fVertRes = oGdPictureImaging.GetVerticalResolution(hImg);
                    if (fHorzRes >= fVertRes & fHorzRes > intDPI)
                    {
                        intDPI = fHorzRes;
                    }
                    else if (fVertRes > intDPI)
                    {
                        intDPI = fVertRes;
                    }
                    oGdPictureImaging.ReleaseGdPictureImage(hImg);
                }
            }
            dpi = (int)System.Math.Round((double)intDPI);
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
        return dpi;
    }
    public bool IsRegister()
    {
        bool result = default(bool);
        string cpu_key;
        try
        {
            cpu_key = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\SYSDSBK").GetValue("OFLAG"));
            cpu_key = Decrypt(cpu_key, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
            // "ONE" reads the saved trial count, and "TWO" means the trial is over (count forced
            // to 100). "THREE" checks the machine-bound OCRKey. Any other value, including a
            // failed decrypt, is treated as expired.
            switch (cpu_key)
            {
                case "ONE":
                    {
                        result = false;
                        break;
                    }
                case "TWO":
                    {
                        OCR_FileCount = 100;
                        WriteLogOCR("OCR trial period is completed");
                        result = false;
                        return result;
                    }
                case "THREE":
                    {
                        cpu_key = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("OCRKey"));
                        // The key is decrypted with the CPU id as passphrase, so it works only on
                        // the machine whose first processor gives that id.
                        cpu_key = Decrypt(cpu_key, cpuID, "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                        // Decrypt returns null only when it throws, so any successful decryption
                        // counts as registered.
                        if (!String.Equals(cpu_key, null))
                        {

                            result = true;
                            return result;
                        }
                        else
                        {
                            OCR_FileCount = 100;
                            result = false;
                            break;
                        }
                    }
                default:
                    {
                        OCR_FileCount = 100;
                        result = false;
                        return result;
                    }
            }
            // Only "ONE", and "THREE" with a key that fails, reach here to load the saved count.
            // If the value is missing or cannot be read, the catch sets the count to 100.
            OCR_FileCount = Conversions.ToShort(Decrypt(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server").GetValue("Opcnt").ToString(), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192));
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
            OCR_FileCount = 100;
        }
        return result;
    }
    public string Decrypt(string cipherText, string passPhrase, string saltValue, string hashAlgorithm, int passwordIterations, string initVector, int keySize)
        {
        string result = default(string);
        try
        {
            //converting key and iv to bye Array  
            byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);
            byte[] cipherTextBytes = Convert.FromBase64String(cipherText);
            //First, we must create a password, from which the key will be //derived.  
            PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);
            //Use the password to generate pseudo-random bytes for the encryption  
            //key. Specify the size of the key in bytes (instead of bits). 
            byte[] keyBytes = password.GetBytes((int)System.Math.Round(keySize / 8d));
            //Create uninitialized Rijndael encryption object.  
            RijndaelManaged symmetricKey = new RijndaelManaged();
            //It is reasonable to set encryption mode to Cipher Block Chaining  
            //(CBC). Use default options for other symmetric key parameters.  
            symmetricKey.Mode = CipherMode.CBC;
            //Generate decryptor from the existing key bytes and initialization  
            //vector. Key size will be defined based on the number of the key  
            //bytes.
            ICryptoTransform decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);
            //Define memory stream which will be used to hold encrypted data.  
            MemoryStream memoryStream = new MemoryStream(cipherTextBytes);
            //Define memory stream which will be used to hold encrypted data.  
            CryptoStream cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read);
            //Since at this point we don't know what the size of decrypted data  
            //will be, allocate the buffer long enough to hold ciphertext;  
            //plaintext is never longer than ciphertext.  
            //now decrypting the data and returning a string 
            byte[] plainTextBytes = new byte[(cipherTextBytes.Length + 1)];
            int decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);
            memoryStream.Close();
            cryptoStream.Close();
            string plainText = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);
            result = plainText;
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
        return result;
    }
    public string Encrypt(string plainText, string passPhrase, string saltValue, string hashAlgorithm, int passwordIterations, string initVector, int keySize)
        {
        string result = default(string);
        try
        {
            //converting key and iv to byt Array  
            byte[] initVectorBytes = Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = Encoding.ASCII.GetBytes(saltValue);
            //converting string to byte array whcih is to be encrypted
            byte[] plainTextBytes = Encoding.UTF8.GetBytes(plainText);
            //First, we must create a password, from which the key will be  
            //derived.  
            PasswordDeriveBytes password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);
            //Use the password to generate pseudo-random bytes for the encryption  
            //key. Specify the size of the key in bytes (instead of bits). 
            byte[] keyBytes = password.GetBytes((int)System.Math.Round(keySize / 8d));
            //Create uninitialized Rijndael encryption object.  
            RijndaelManaged symmetricKey = new RijndaelManaged();
            //It is reasonable to set encryption mode to Cipher Block Chaining  
            //(CBC). Use default options for other symmetric key parameters. 
            symmetricKey.Mode = CipherMode.CBC;
            //Generate encryptor from the existing key bytes and initialization //vector. Key size will be defined based on the number of the key  
            //bytes.  
            ICryptoTransform encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);
            //Define memory stream which will be used to hold encrypted data. 
            MemoryStream memoryStream = new MemoryStream();
            CryptoStream cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write);
            //now encrypting the data 
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);
            // FlushFinalBlock writes the padded last block. Without it, ToArray would miss the
            // final block.
            cryptoStream.FlushFinalBlock();
            //convert encrypted data into a base64-encoded string  
            byte[] cipherTextBytes = memoryStream.ToArray();
            memoryStream.Close();
            cryptoStream.Close();
            string cipherText = Convert.ToBase64String(cipherTextBytes);
            result = cipherText;
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
        return result;
    }
    public void Addversion4(string destFileid)
        {
        try
        {
            ArrayList arrSize;
            ArrayList arrParam = new ArrayList();
            ArrayList arrDic;
            ArrayList arrValue;
            ArrayList arrType;
            ArrayList arrS;
            arrValue = new ArrayList();
            arrType = new ArrayList();
            arrDic = new ArrayList();
            arrS = new ArrayList();
            arrSize = new ArrayList();
            arrParam.Add("IMPORT");
            arrDic.Add("OPERATION");
            arrValue.Add(1);
            arrType.Add(System.Data.SqlDbType.Char);
            arrSize.Add(10);
            arrParam.Add("NEWVERSION");
            arrDic.Add("FILE_STATUS");
            arrValue.Add(1);
            arrType.Add(System.Data.SqlDbType.Char);
            arrSize.Add(10);
            arrParam.Add("");
            arrDic.Add("SRCFILEID");
            arrValue.Add(1);
            arrType.Add(System.Data.SqlDbType.Char);
            arrSize.Add(15);
            arrParam.Add(destFileid);
            arrDic.Add("DESTFILEID");
            arrValue.Add(1);
            arrType.Add(System.Data.SqlDbType.Char);
            arrSize.Add(10);
            arrParam.Add("UR0001");
            arrDic.Add("CURRENTUSER");
            arrValue.Add(1);
            arrType.Add(System.Data.SqlDbType.Char);
            arrSize.Add(6);

            objDB.storeProcedureNonQuery("NEWFILEVERSION", arrDic, arrParam, arrValue, ref arrS, arrType, arrSize);
            arrDic.Clear();
            arrValue.Clear();
            arrType.Clear();
            arrParam.Clear();
            arrSize.Clear();
            arrS.Clear();
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
    }
    private void StartInexing()
        {
            DataSet ds = new DataSet();
        try
        {
            // An unregistered install processes files only while the persisted count is below 100.
            if (OCR_Register || (!OCR_Register && OCR_FileCount < 100))
            {
                short n = default(short);
                do
                {
                    try
                    {
                        // When OCRPDFImports is false, only the import pass (n = 0) is skipped.
                        // The scan and re-OCR passes still run.
                        if (!(Operators.ConditionalCompareObjectEqual(Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).GetValue("OCRPDFImports"), false, false) & n == 0))
                        {
                            ds.Clear();
                            // Pass 0 takes Import rows (flag 3), pass 1 takes Scan rows (flag 1)
                            // and pass 2 takes ReOCR rows (flag 5). Each pass takes at most 25
                            // PDFs per tick.
                            switch (n)
                            {
                                case 0:
                                    {
                                        objDB.cmdDataset("SELECT TOP 25 * FROM CONTAINER WHERE OCR_FLAG=" + Conversions.ToString(System.Convert.ToInt16(3)) + " AND  UPPER(DBO.GETFILEEXTENSION(FILENAME,0))='PDF'", ref ds, "OCR");
                                        break;
                                    }
                                case 1:
                                    {
                                        objDB.cmdDataset("SELECT TOP 25 * FROM CONTAINER WHERE OCR_FLAG=" + Conversions.ToString(System.Convert.ToInt16(1)) + " AND  UPPER(DBO.GETFILEEXTENSION(FILENAME,0))='PDF'", ref ds, "OCR");
                                        break;
                                    }
                                case 2:
                                    {
                                        objDB.cmdDataset("SELECT TOP 25 * FROM CONTAINER WHERE OCR_FLAG=" + Conversions.ToString(System.Convert.ToInt16(5)) + " AND  UPPER(DBO.GETFILEEXTENSION(FILENAME,0))='PDF'", ref ds, "OCR");
                                        break;
                                    }
                            }
                            foreach (DataRow dr in ds.Tables["OCR"].Rows)
                            {
                                // Rows after the limit is reached are left unprocessed, but
                                // OCR_TrialCompleted and the registry write still run once for
                                // each such row.
                                if (OCR_Register == false && OCR_FileCount >= 100)
                                {
                                    OCR_TrialCompleted();
                                    Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).SetValue("Opcnt", Encrypt(Conversions.ToString(100), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192));
                                }
                                else if (!System.Convert.IsDBNull(dr["FILEID"]))
                                {
                                    // Marks the row Processing (10) before any work starts, so the
                                    // next selection by flag 3, 1 or 5 cannot pick it up again.
                                    SetOcrFlag(Conversions.ToString(dr["FILEID"]), System.Convert.ToInt16(10));
                                    strExt = System.IO.Path.GetExtension(Conversions.ToString(dr["FILENAME"]));
                                    // The temp file name is FILEID plus the original extension,
                                    // and DelteFile and OCR_File build the same name.
                                    if (DownloadFile(Conversions.ToString(Operators.ConcatenateObject(dr["FILEID"], strExt)), (byte[])dr["DOCUMENT"]))
                                    {
                                        if (strExt.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase))
                                        {
                                            fleSize = 0;
                                            switch (n)
                                            {
                                                // 0: OCR part is running(Import worker)

                                                case 0:
                                                    valOCR = (OCR)OCR_File(string.Format("{0}\\{1}{2}", strPhysicalLoc, dr["FILEID"], strExt), OCR.Import, Conversions.ToString(dr["FILEID"]));
                                                    break;
                                                // 1: OCR part is running (Scan Worker)
                                                case 1:
                                                    valOCR = (OCR)OCR_File(string.Format("{0}\\{1}{2}", strPhysicalLoc, dr["FILEID"], strExt), OCR.Scan, Conversions.ToString(dr["FILEID"]));
                                                    break;
                                                // 2: OCR part is running (Re-OCR Worker)
                                                case 2:
                                                    valOCR = (OCR)OCR_File(string.Format("{0}\\{1}{2}", strPhysicalLoc, dr["FILEID"], strExt), OCR.ReOCR, Conversions.ToString(dr["FILEID"]), true);
                                                    break;
                                            }
                                            // Failure stores 6. Successful Import and ReOCR rows
                                            // are written back with a version note, while
                                            // successful Scan rows are written back without one.
                                            // Any other result, such as 4, is stored as its own
                                            // number.
                                            if (valOCR == OCR.Failure)
                                            {
                                                SetOcrFlag(Conversions.ToString(dr["FILEID"]), System.Convert.ToInt16(6));
                                            }
                                            else if ((n == 0 || n == 2) && valOCR == OCR.OCRed)
                                            {
                                                UpdateContainer(Conversions.ToString(dr["FILEID"]), false);
                                            }
                                            else if (valOCR == OCR.OCRed)
                                            {
                                                UpdateContainer(Conversions.ToString(dr["FILEID"]), true);
                                            }
                                            else
                                            {
                                                SetOcrFlag(Conversions.ToString(dr["FILEID"]), System.Convert.ToInt16((int)valOCR));
                                            }
                                        }
                                        else
                                        {
                                            SetOcrFlag(Conversions.ToString(dr["FILEID"]), System.Convert.ToInt16(6));

                                        }
                                        // Runs for every row that was written to disk, whatever
                                        // the OCR result was.
                                        DelteFile(Conversions.ToString(dr["FILEID"]));
                                        // if already registered, no point in writing it to the registry OPCNT
                                        if (OCR_Register == false)
                                        {
                                            // The count is written after each file, so an abnormal
                                            // stop loses at most the current file.
                                            Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).SetValue("Opcnt", Encrypt(Conversions.ToString(OCR_FileCount), "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192));
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        WriteLogOCR(ex.ToString());
                    }
                   n = System.Convert.ToInt16(n + 1);
                } while (n <= 2);
                // Called once after all three passes, not once per pass.
                objDB.MemoryRefresh();
            }
            else
            {
                //this is when trail is completed
                OCR_TrialCompleted();
            }
            ds.Dispose();
            OptimizeMemory();
            objDB.closeConnection();
        }
        catch (Exception ex)
        {
            WriteLogOCR(ex.ToString());
        }
        finally
        {
            // Also clears the flag that the timer callback sets, so a pass that ends early here
            // still allows the next tick to run.
            blnIndexingIsRunning = false;

        }
    }
        public void DelteFile(string strFileID)
        {

            try
            {
                System.IO.File.Delete(strPhysicalLoc + "\\" + strFileID + strExt);
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
        }
        public void UpdateContainer(string strFileID, bool blnScan)
        {
            //When the OCR is done, Updating the database
            ArrayList arrParam;
            ArrayList arrDic;
            ArrayList arrType;
            ArrayList arrSize;
            string strSQL;
            // The note is written into the SQL text itself and not passed as a parameter, so it
            // must not contain a single quote.
            string versionNot = "OCR işlemi tarafndan otomatik oluşturulan versiyon";
            byte[] bytDoc;
            try
            {
                // Reads the OCR output that was copied over the downloaded file. If the bytes are
                // missing, the row is marked as Failure instead.
                bytDoc = GetBytesFromFile(strPhysicalLoc + "\\" + strFileID + strExt);
                if (!(bytDoc == null))
                {
                    arrDic = new ArrayList();
                    arrParam = new ArrayList();
                    arrSize = new ArrayList();
                    arrType = new ArrayList();
                    // Only non-scan rows get the automatic version note. Both variants set flag 7
                    // and store fleSize, which was taken from the OCR temp output.
                    if (blnScan == false)
                    {
                        strSQL = "UPDATE CONTAINER SET OCR_FLAG=" + Conversions.ToString(7) + ",VERSIONNOTE='" + versionNot + "',FILESIZE=" + Conversions.ToString(fleSize) + ",DOCUMENT=@1 WHERE FILEID =@2";
                    }
                    else
                    {
                        strSQL = "UPDATE CONTAINER SET OCR_FLAG=" + Conversions.ToString(7) + ",FILESIZE=" + Conversions.ToString(fleSize) + ",DOCUMENT=@1 WHERE FILEID =@2";
                    }
                    arrParam.Add("1");
                    arrDic.Add(bytDoc);
                    arrType.Add(System.Data.SqlDbType.VarBinary);
                    arrSize.Add(bytDoc.Length);
                    arrParam.Add("2");
                    arrDic.Add(strFileID);
                    arrType.Add(System.Data.SqlDbType.VarChar);
                    arrSize.Add(Strings.Len(strFileID));
                    objDB.cmdExecuteNonQuery(strSQL, arrParam, arrDic, arrType, arrSize);
                    arrDic.Clear();
                    arrType.Clear();
                    arrParam.Clear();
                    arrSize.Clear();
                }
                else
                {
                    SetOcrFlag(strFileID, System.Convert.ToInt16((int)OCR.Failure));
                }
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, null);
                WriteLogOCR(ex.ToString());
            }
        }
        private void SetOcrFlag(string strFileID, short flag)
        {
            ArrayList arrParam = new ArrayList();
            ArrayList arrDic = new ArrayList();
            ArrayList arrType = new ArrayList();
            ArrayList arrSize = new ArrayList();
            arrParam.Add("1");
            arrDic.Add(strFileID);
            arrType.Add(System.Data.SqlDbType.VarChar);
            arrSize.Add(Strings.Len(strFileID));
            objDB.cmdExecuteNonQuery("UPDATE CONTAINER SET OCR_FLAG=" + Conversions.ToString(flag) + " WHERE FILEID =@1", arrParam, arrDic, arrType, arrSize);
        }
        public bool DownloadFile(string strFileName, byte[] docBytes)
        {
            bool result = default(bool);
            try
            {
                if (System.IO.Directory.Exists(strPhysicalLoc.ToString()) == false)
                {
                    System.IO.Directory.CreateDirectory(strPhysicalLoc.ToString());
                }
                // Removes any leftover copy first, including read-only ones, because CreateNew
                // throws if the file already exists.
                if (System.IO.File.Exists(strPhysicalLoc + "\\" + strFileName.ToString()))
                {
                    System.IO.File.SetAttributes(strPhysicalLoc.ToString() + "\\" + strFileName.ToString(), System.IO.FileAttributes.Normal);
                    System.IO.File.Delete(strPhysicalLoc.ToString() + "\\" + strFileName.ToString());
                }
                System.IO.FileStream objDownLoad = new System.IO.FileStream(strPhysicalLoc.ToString() + "\\" + strFileName.ToString(), System.IO.FileMode.CreateNew, System.IO.FileAccess.Write);
                objDownLoad.Write(docBytes, 0, docBytes.Length);
                objDownLoad.Close();
                result = true;
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
                result = false;
            }
            return result;
        }
        public static System.Byte[] GetBytesFromFile(string fullFilePath)
        {

            System.IO.FileStream fs = System.IO.File.OpenRead(fullFilePath);

            try
            {
                // The array length is exactly fs.Length. Files of 2 GB or more would overflow the
                // Int32 count passed to Read.
                byte[] bytes = new byte[System.Convert.ToInt64(fs.Length - 1L + 1L)];
                fs.Read(bytes, 0, System.Convert.ToInt32(fs.Length));
                fs.Close();
                return bytes;
            }
            finally
            {
                fs.Close();
            }

        }
        public void OCR_TrialCompleted()
        {
            try
            {
                string flag;
                string cpu_key;
                flag = Conversions.ToString(Registry.LocalMachine.OpenSubKey("Software\\SYSDSBK").GetValue("OFLAG"));
                flag = Decrypt(flag, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                // If the flag is "THREE", it rechecks the machine key and caps the count only when
                // that check fails. Any other flag is switched to "TWO", the count is capped and
                // OCR is turned off in SETTING.
                if (string.Compare(flag, "THREE", false) == 0)
                {
                    OCR_Register = IsRegister();
                    if (OCR_Register == false)
                    {
                        OCR_FileCount = 100;
                        cpu_key = Encrypt("100", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                        Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).SetValue("Opcnt", cpu_key);
                        return;
                    }
                }
                else
                {
                    flag = Encrypt("TWO", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                    Registry.LocalMachine.OpenSubKey("Software\\SYSDSBK", true).SetValue("OFLAG", flag);
                    OCR_FileCount = 100;
                    cpu_key = Encrypt("100", "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192);
                    Registry.LocalMachine.OpenSubKey("Software\\Melranex\\DVSB\\Server", true).SetValue("Opcnt", cpu_key);
                    objDB.cmdExecuteNonQuery("UPDATE SETTING SET OCRENABLE = 0", null, null, null, null);
                }
            }
            catch (Exception ex)
            {
                WriteLogOCR(ex.ToString());
            }
        }
        public void OptimizeMemory()
        {
            try
            {
                Process MyProc = Process.GetCurrentProcess();
                // Passing -1 for both sizes asks Windows to trim the process working set. This
                // frees pages held after the large image buffers have been released.
                SetProcessWorkingSetSize(MyProc.Handle, -1, -1);
            }
            catch (Exception)
            {
            }
        }
    }
}
