using System;
using Microsoft.VisualBasic.ApplicationServices;

namespace GenialSiS.My
{
    /// <summary>
    /// What the Visual Basic compiler makes for a Windows Forms program, with the members that this
    /// program calls: My.Application, the start, and My.Forms, the forms' default instances. Each
    /// thread has its own, as in Visual Basic.
    /// </summary>
    internal static class MyProject
    {
        [ThreadStatic] private static MyApplication application;
        [ThreadStatic] private static MyForms forms;

        internal static MyApplication Application
        {
            get { return application ?? (application = new MyApplication()); }
        }

        internal static MyForms Forms
        {
            get { return forms ?? (forms = new MyForms()); }
        }

        /// <summary>A form's default instance is made again once it has been disposed.</summary>
        internal sealed class MyForms
        {
            private Form1 form1;
            private Form2 form2;

            public Form1 Form1
            {
                get { return form1 == null || form1.IsDisposed ? (form1 = new Form1()) : form1; }
            }

            public Form2 Form2
            {
                get { return form2 == null || form2.IsDisposed ? (form2 = new Form2()) : form2; }
            }
        }
    }

    internal class MyApplication : WindowsFormsApplicationBase
    {
        public MyApplication()
        {
            SaveMySettingsOnExit = true;
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }

        protected override void OnCreateMainForm()
        {
            MainForm = MyProject.Forms.Form1;
        }

        [STAThread]
        internal static void Main(string[] args)
        {
            MyProject.Application.Run(args);
        }
    }
}
