using Microsoft.VisualBasic.Devices;

namespace dba2csv;

/// <summary>
/// What Visual Basic's My gives a VB program: the computer and the forms' default instances.
/// </summary>
internal static class MyProject
{
    public static readonly Computer Computer = new Computer();

    /// <summary>
    /// Each default instance is made anew when it is null or disposed, as My.Forms does.
    /// </summary>
    public static class Forms
    {
        private static Form1 form1;
        private static FileForm fileForm;
        private static RegisterForm registerForm;

        public static Form1 Form1 => Create(ref form1);

        public static FileForm FileForm => Create(ref fileForm);

        public static RegisterForm RegisterForm => Create(ref registerForm);

        private static T Create<T>(ref T instance) where T : System.Windows.Forms.Form, new()
        {
            if (instance == null || instance.IsDisposed)
            {
                instance = new T();
            }
            return instance;
        }
    }
}
