// Stand-in for System.Windows.Forms.Integration.ElementHost (assembly WindowsFormsIntegration),
// which Mono does not have. It is a plain Control that keeps the WPF element it is given in Child
// (typed Object, so no WPF type is needed to load it) and shows nothing of it, so that the forms
// whose designers place an ElementHost can be created under Mono.
namespace System.Windows.Forms.Integration
{
    public class ElementHost : Control
    {
        public object Child { get; set; }
    }
}
