namespace CSharpForms.Properties
{
    /// <summary>
    /// The program's images. Loading is the picture shown while a grid loads; here a blank
    /// placeholder of the same use.
    /// </summary>
    internal class Resources
    {
        internal static System.Drawing.Bitmap Loading
        {
            get { return new System.Drawing.Bitmap(32, 32); }
        }
    }
}
