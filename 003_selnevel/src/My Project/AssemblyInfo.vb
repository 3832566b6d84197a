<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ReceiptPrinter.Tests")>
