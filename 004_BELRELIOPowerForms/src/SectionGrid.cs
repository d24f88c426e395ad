/*
 * A Grid that carries the FormSection passed to its constructor, plus a FormSectionControl that
 * can be assigned afterwards.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Ink;
using System.Windows.Media.Animation;

namespace BELRELIO.PowerForms
{
    public class SectionGrid : Grid
    {
        public FormSection Section { get; set; }
        public FormSectionControl SectionControl { get; set; }
        public SectionGrid(FormSection section)
            : base()
        {
            this.Section = section;
        }
    }



}
