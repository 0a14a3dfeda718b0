// Stand-in for XMLExchangePlus.ErrType and XMLExchangePlus.ValidationError (NAACCR XML exchange
// library): what RegistryPlusXmlNavigator.Validate reports for a value or for the structure.
namespace XMLExchangePlus
{
    public enum ErrType
    {
        Error,
        Warning
    }

    public class ValidationError
    {
        public ErrType ErrorType { get; set; }

        /// <summary>The dictionary item the value belongs to; null for a structure error.</summary>
        public NAACCRItem Item { get; set; }

        public string Message { get; set; }
    }
}
