namespace BELRELIO.PowerForms.Core
{
    /// <summary>
    /// The form a query runs for: the loaders let it put its controls' values into formulas and
    /// criteria before the query goes to the server.
    /// </summary>
    public interface IFormTemplate
    {
        string FixFormula(string formula);

        SearchSpec[] FixCriteria(SearchSpec[] specs);
    }
}
