namespace CallaVio
{
}
