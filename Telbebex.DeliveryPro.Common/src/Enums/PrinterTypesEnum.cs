/*
 * Kitchen, label and fiscal printer kinds, numbered 0, 1 and 2 by default.
 */
namespace Telbebex.DeliveryPro.Common.Enums
{
    public enum PrinterTypesEnum
    {
        KitchenPrinter,
        LabelPrinter,
        FiscalPrinter
    }
}
