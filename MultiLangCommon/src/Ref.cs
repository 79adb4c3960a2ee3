/*
 * Holds a settable value of T in a shared object; ToString gives empty text for null.
 */
namespace MultiLangCommon
{
    public class Ref<T>
    {
        public Ref()
        {
        }

        public Ref(T value)
            => Value = value;

        public T Value { get; set; }

        public override string ToString()
            => Value?.ToString() ?? "";
    }
}
