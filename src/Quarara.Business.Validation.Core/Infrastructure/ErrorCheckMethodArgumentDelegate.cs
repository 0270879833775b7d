/*
 * Signature every error check implements; it returns true when the target passes.
 */
namespace Quarara.Business.Validation.Core.Infrastructure 
{
    public delegate bool ErrorCheckHandler(object target, IErrorCheckArgs e);
}
