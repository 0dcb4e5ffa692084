// Plays the part of the clinic's desktop program, the COM host of the C# libraries: calls them on
// input from the command line and prints what comes back.
using System;

static class Program
{
    static int Main(string[] args)
    {
        // Every command needs at least one value after its name, and elegibilidade needs only that
        // one, so fewer than two arguments prints the usage and exits with 1.
        if (args.Length < 2)
        {
            Console.WriteLine("uso: ClinicExample.exe tiss <url> <arquivo.xml>");
            Console.WriteLine("     ClinicExample.exe elegibilidade <matricula>");
            Console.WriteLine("     ClinicExample.exe assinar <\"CN=nome\"> <texto>");
            Console.WriteLine("     ClinicExample.exe verificar <texto> <assinatura>");
            Console.WriteLine("     ClinicExample.exe pdf <entrada.pdf> <saida.pdf> <\"CN=nome\"> <motivo[|senha]> <CRM> <UF> [especialidade] [tipo 1-9]");
            return 1;
        }
        switch (args[0])
        {
            case "tiss":
                // The whole XML file is read into one string and sent with the URL in args[1];
                // whatever string comes back is printed unchanged.
                Console.WriteLine(new TissWS.TISS.WebServices().WebServiceTISS(args[1], System.IO.File.ReadAllText(args[2])));
                break;
            case "elegibilidade":
                // Both start empty and go in by ref, so the check can fill in the holder's name
                // when it returns true or the error text when it returns false.
                string nome = "", erro = "";
                bool valida = new TissWS.TISS.WebServices().VerificaMatriculaValidaDaldarenUberlancia(args[1], ref nome, ref erro);
                Console.WriteLine(valida ? "S " + nome : "N " + erro);
                break;
            case "assinar":
                Console.WriteLine(new AssinarHistoricoDoctors.Assinar().AssinarTexto(args[1], args[2]));
                break;
            case "verificar":
                Console.WriteLine(new AssinarHistoricoDoctors.Assinar().VerificarAssinaturaPosterior(args[1], args[2]) ? "valida" : "invalida");
                break;
            case "pdf":
                // The object is driven through its interface: both paths are set and ReloadCerts
                // is given the certificate name before Assinar is called.
                DoctorsUtil_46.IAssinarPDFANS_46 pdf = new DoctorsUtil_46.AssinarPDFANS_46();
                pdf.inputPDF = args[1];
                pdf.outputPDF = args[2];
                pdf.ReloadCerts(args[3]);
                // args[4] is the reason, which the usage text says may end in |password. The
                // specialty defaults to an empty string when only six arguments are given. args[8]
                // goes through int.Parse and is cast to TipoImpresso, and it is 1 when absent. For
                // example, "pdf a.pdf b.pdf CN=x motivo 123 SP" signs with specialty "" and type
                // 1.
                bool assinado = pdf.Assinar(args[4], "", "", true, args[5], args[6], args.Length > 7 ? args[7] : "",
                                            (DoctorsUtil_46.IAssinarPDFANS_46.TipoImpresso)(args.Length > 8 ? int.Parse(args[8]) : 1));
                Console.WriteLine(assinado ? "assinado " + args[2] : "nao assinado");
                // A failed signing exits with 1, like the usage and unknown-command paths; every
                // command that falls through to the end returns 0.
                if (!assinado) return 1;
                break;
            default:
                Console.WriteLine("comando desconhecido: " + args[0]);
                return 1;
        }
        return 0;
    }
}
